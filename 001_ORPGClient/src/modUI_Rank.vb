' Draws the ranking window and handles its clicks, along with helpers that turn saved equipment
' into a character figure and shorten money amounts. Input_Rank sets the shared RankTab and
' RankSubTab from button clicks. DrawUI_Rank reads RankTab on each draw to choose which list in
' PlayerRank to show, its title and how its columns are worded. For the top three rows it calls
' DrawCharacterPaperdoll, which reorders equipment slots through PaperdollList for the facing
' direction and layers the body, head, hair and items. GetCurrency formats the value column, and
' GetPlayerRaceByClass chooses the hair set for a figure.
Option Explicit On

Module modUI_Rank

    ''' <summary>
    ''' Ranking data read by DrawUI_Rank: Rank is indexed by the MyRankType value in RankTab, and
    ''' each Players list is read at positions 1 to 10.
    ''' </summary>
    Public PlayerRank As PlayerRankRec
    ''' <summary>
    ''' Selected list as a MyRankType number; it picks the title, the entry in PlayerRank.Rank and
    ''' the wording of each column, and stays 0 (Level) until a tab button is clicked.
    ''' </summary>
    Public RankTab As Byte
    ''' <summary>
    ''' Active group of tab buttons: 1 makes buttons 5 to 10 choose the gathering and trade lists,
    ''' and any other value makes buttons 5 to 8 choose Level, Mastery, Honor and Quest.
    ''' </summary>
    Public RankSubTab As Byte

#Region "Functions"
    ''' <summary>
    ''' Converts one text field with CInt; text that cannot be converted gives 0 instead of an
    ''' error.
    ''' </summary>
    Public Function StrArrayToIntArray(ByVal st As String) As Integer
        Dim x As Integer

        Try
            x = CInt(st)
        Catch ex As Exception
        End Try

        Return x
    End Function

    ''' <summary>
    ''' Parses a comma-separated list of item numbers and rearranges its first 16 entries into the
    ''' slot order PaperdollList gives for the direction: entry k of the result is the input entry
    ''' at position PaperdollList(direction).Item(k + 1). For example, if that list maps slot 1 to
    ''' 3, the third number in the text lands first. Input with a single entry returns Nothing, and
    ''' any failure during parsing or reordering, such as fewer than 16 entries or a value too large
    ''' for a UShort, returns 17 zeros.
    ''' </summary>
    Public Function ReOrderStringPaperdoll(ByVal paperdoll As String, ByVal direction As Byte) As UShort()
        Dim newPaperdoll() As UShort

        Try
            If String.IsNullOrEmpty(direction) Then Exit Function

            Dim nStr() As String = paperdoll.Split(","c)
            newPaperdoll = System.Array.ConvertAll(nStr, Function(s As String) CUShort(StrArrayToIntArray(s)))
            ' The copy is needed because entries are overwritten in place while later slots must
            ' still read the original order.
            Dim clonePaperdoll() As UShort = CType(newPaperdoll.Clone(), UShort())
            If newPaperdoll.Length > 1 Then
                For i = 1 To 16
                    newPaperdoll(i - 1) = clonePaperdoll(PaperdollList(direction).Item(i) - 1)
                Next
            Else
                Exit Function
            End If

        Catch ex As Exception
            newPaperdoll = New UShort(16) {}
        End Try

        Return newPaperdoll
    End Function

    ''' <summary>
    ''' Classes come in pairs sharing a race; a class outside these six leaves the result at the
    ''' enum's zero value.
    ''' </summary>
    Public Function GetPlayerRaceByClass(ByVal plyClass As PlayerClass) As PlayerRace

        Select Case CType(plyClass, PlayerClass)
            Case PlayerClass.Knight, PlayerClass.Mage
                GetPlayerRaceByClass = PlayerRace.Human
            Case PlayerClass.Hunter, PlayerClass.Druid
                GetPlayerRaceByClass = PlayerRace.Fox
            Case PlayerClass.Stalker, PlayerClass.Necromancer
                GetPlayerRaceByClass = PlayerRace.Wolf
        End Select
    End Function

    ''' <summary>
    ''' Draws one figure at Pos from 64 by 64 frames, facing the given direction. Slots are copied
    ''' into tmpPaperdoll in PaperdollList order and drawn from slot 1 to 16, so later slots cover
    ''' earlier ones, and the body, head and hair appear when the body slot comes up. A held tool
    ''' replaces the weapon picture and hides the shield, and diggingHelmet replaces the helmet. Any
    ''' exception ends the drawing for that call with nothing reported.
    ''' </summary>
    Public Sub DrawCharacterPaperdoll(ByVal sprite As UShort, ByVal hair As UShort, ByVal hairColor As SFML.Graphics.Color, ByVal paperdoll() As Paperdoll, ByVal Pos As Vector2, Optional ByVal weaponTool As Tool = Tool.none, Optional ByVal diggingHelmet As Boolean = False, Optional ByVal direction As Byte = 0, Optional ByVal playerClass As Byte = 0)
        Try

            If IsNothing(paperdoll) Then Exit Sub
            ' Index 0 stays unused so that slot numbers 1 to 16 match PaperdollList.Item.
            Dim tmpPaperdoll(16) As Paperdoll
            For i = 1 To 16
                tmpPaperdoll(i).sprite = paperdoll(PaperdollList(direction).Item(i)).sprite
                tmpPaperdoll(i).color = dfColor
            Next

            ' i - 1 runs over the slots filled above, 1 to 16.
            For i = 2 To 17
                ' Empty slots draw nothing, but the body slot still draws the body and head below.
                If Item(tmpPaperdoll(i - 1).sprite).Type = ItemType.NoneType AndAlso i - 1 <> PaperdollList(direction).Body Then
                    Continue For
                End If
                Dim itemNum As Integer = 0

                ' Slot 3 takes item 71 whenever diggingHelmet is set, before the item's own
                ' picture is looked at.
                If (i - 1 = 3) And diggingHelmet Then
                    itemNum = 71
                Else
                    If Item(tmpPaperdoll(i - 1).sprite).Paperdoll.sprite > 0 Then
                        Select Case Item(tmpPaperdoll(i - 1).sprite).Type
                            Case ItemType.Helmet
                                itemNum = IIf(diggingHelmet, 71, tmpPaperdoll(i - 1).sprite)
                            Case ItemType.Weapon
                                If weaponTool = Tool.pickaxe Then
                                    itemNum = 566
                                ElseIf weaponTool = Tool.hatchet Then
                                    itemNum = 567
                                ElseIf weaponTool = Tool.rod Then
                                    itemNum = 312
                                ElseIf weaponTool = Tool.net Then
                                    itemNum = 423
                                Else

                                    ' With no tool the weapon draws as itself, but a digging
                                    ' helmet hides it by leaving itemNum at 0.
                                    itemNum = IIf(diggingHelmet, 0, tmpPaperdoll(i - 1).sprite)
                                End If
                            Case ItemType.Shields
                                ' Exit Select leaves itemNum at 0, so no shield is drawn while any
                                ' tool is held.
                                If Not weaponTool = Tool.none Then Exit Select
                                itemNum = IIf(diggingHelmet, 0, tmpPaperdoll(i - 1).sprite)
                            Case Else
                                itemNum = tmpPaperdoll(i - 1).sprite
                        End Select
                    Else
                        Dim defaultPaperDollNum As Short = 0
                        ' An item with no paperdoll picture draws nothing, except in the weapon
                        ' slot, where a held tool still draws its picture; with no tool, itemNum
                        ' stays 0.
                        If (i - 1 = Equipment.Weapon) Then
                            If weaponTool = Tool.pickaxe Then
                                itemNum = 566
                            ElseIf weaponTool = Tool.hatchet Then
                                itemNum = 567
                            ElseIf weaponTool = Tool.rod Then
                                itemNum = 312
                            ElseIf weaponTool = Tool.net Then
                                ' In this branch the item has no picture, so the condition is
                                ' false and the net shows item 423.
                                itemNum = IIf(Item(tmpPaperdoll(i - 1).sprite).Paperdoll.sprite > 0, tmpPaperdoll(i - 1), 423)
                            End If
                        End If
                    End If
                End If

                Dim playerSpDir As Byte

                ' Maps the facing direction to a frame row in the sprite sheets: Down is row 0,
                ' Right 1, Left 2 and Up 3; the row times 64 gives the source y.
                Select Case direction
                    Case DirectionType.Up
                        playerSpDir = 3
                    Case DirectionType.Left
                        playerSpDir = 2
                    Case DirectionType.Down
                        playerSpDir = 0
                    Case DirectionType.Right
                        playerSpDir = 1
                End Select

                If (i - 1 = PaperdollList(direction).Body) Then

                    Dim Color As SFML.Graphics.Color
                    ' Hunter and Stalker bodies are drawn untinted; every other class tints the
                    ' body with hairColor.
                    If Not playerClass = modEnumerations.PlayerClass.Hunter And Not playerClass = modEnumerations.PlayerClass.Stalker Then
                        Color = hairColor
                    Else
                        Color = dfColor
                    End If

                    RenderTexture(Tex_Player(sprite).body, Pos.x, Pos.y, 0, playerSpDir * 64, 64, 64, 64, 64, Color, GameWindow)
                    RenderTexture(Tex_Player(sprite).head, Pos.x, Pos.y, 0, playerSpDir * 64, 64, 64, 64, 64, dfColor, GameWindow)

                    ' Hair is skipped under the digging helmet, or when the item in the reordered
                    ' slot 4 has isHair set.
                    If Not diggingHelmet And Item(tmpPaperdoll(4).sprite).isHair = 0 Then
                        Dim tmpCharacter As New CharacterSprite(0)

                        tmpCharacter.DrawHair(hair, GetPlayerRaceByClass(CType(playerClass, modEnumerations.PlayerClass)), tmpCharacter.GetCharacterPos(New Vector2(64, 64), Pos, New Vector2(0, 64 * playerSpDir)), hairColor, True)
                        tmpCharacter = Nothing
                    End If

                End If

                If itemNum > 0 Then
                    Dim spDir As Integer
                    ' Shield, weapon and pickaxe pictures use the row from GetSpriteDir instead of
                    ' the figure's own row, and the picture comes from the item's Paperdoll.sprite
                    ' rather than the item number itself.
                    If GetEquipmentByNum(tmpPaperdoll(i - 1).sprite) = Equipment.Shield _
                        Or GetEquipmentByNum(tmpPaperdoll(i - 1).sprite) = Equipment.Weapon _
                        Or GetEquipmentByNum(tmpPaperdoll(i - 1).sprite) = Equipment.Pickaxe Then
                        spDir = GetSpriteDir(playerSpDir) * 64
                    Else
                        spDir = playerSpDir * 64
                    End If
                    RenderTexture(PaperDollGFX(Item(itemNum).Paperdoll.sprite), Pos.x, Pos.y, 0, spDir, 64, 64, 64, 64, dfColor, GameWindow)
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shortens large amounts by cutting the decimal text. 10000 to 99999 keep two digits: 45678
    ''' gives 45K, or 45,678 when Abbreviate is False. 100000 to 999999 keep three: 123456 gives
    ''' 123K or 123,456. 1000000 to 9999999 become one digit, a point and the next two, whatever
    ''' Abbreviate is: 1234567 gives 1.23M. Everything else, including exactly 9999, negatives and
    ''' 10000000 or more, comes back as plain digits.
    ''' </summary>
    Public Function GetCurrency(ByVal Amount As Long, Optional ByVal Abbreviate As Boolean = True) As String
        If Amount > 999 Then
            If Amount < 9999 Then
                GetCurrency = Amount.ToString
            ElseIf Amount > 9999 And Amount <= 99999 Then
                If Abbreviate Then
                    GetCurrency = Amount.ToString.Remove(2, Amount.ToString.Length - 2) + "K"
                Else
                    GetCurrency = String.Format("{0},{1}", Amount.ToString.Remove(2, Amount.ToString.Length - 2), Amount.ToString.Remove(0, 2))
                End If
            ElseIf Amount > 99999 And Amount <= 999999 Then
                If Abbreviate Then
                    GetCurrency = Amount.ToString.Remove(3, Amount.ToString.Length - 3) + "K"
                Else
                    GetCurrency = String.Format("{0},{1}", Amount.ToString.Remove(3, Amount.ToString.Length - 3), Amount.ToString.Remove(0, 3))
                End If
            ElseIf Amount > 999999 And Amount <= 9999999 Then
                GetCurrency = Amount.ToString.Remove(1, Amount.ToString.Length - 1)
                ' Remove(0, 1) drops the first digit and the second Remove keeps the next two, so
                ' the fraction is truncated, not rounded: 1999999 gives 1.99M.
                GetCurrency = GetCurrency + "." + Amount.ToString.Remove(0, 1).Remove(2, Amount.ToString.Length - 3) + "M"
            Else
                GetCurrency = Amount.ToString
            End If
        Else
            GetCurrency = Amount.ToString
        End If
    End Function

    ''' <summary>
    ''' Draws the window at X, Y with the list chosen by RankTab: ten rows with name, class icon,
    ''' level and value, plus figures of the top three above the rows. The origin moves by 50 and
    ''' 149 after the title, so every row and figure position below is relative to that shifted
    ''' point, and row i sits i times 19 pixels below it.
    ''' </summary>
    Public Sub DrawUI_Rank(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Dim cWidth As Integer = Size.x
        Dim cHeight As Integer = Size.y

        RenderTexture(Tex_UI(GUIWindow(UIEnum.RANK).pic).graphic.texture, X, Y, 0, 0, cWidth, cHeight, cWidth, cHeight, dfColor, GameWindow)

        Dim tileX As String = String.Format("{0} Ranking", GetEnumName(RankTab, GetType(MyRankType)))
        DrawFonte(tileX, ColorRGBA(255, 168, 108, 255), AlignCenter(tileX, X + 166, 3), Y + 9, 0, GameWindow, False, 3)

        X += 50
        Y += 149

        Dim TextColor As SFML.Graphics.Color
        Dim lineSpacing As Integer = 19

        ' Tab 0 gets no shaded strip; other tabs draw a 32 by 190 band 175 pixels right of the row
        ' origin, starting at the first row and behind the text drawn later.
        If Not RankTab = 0 Then
            RenderTexture(Tex_White, X + 175, Y + lineSpacing, 0, 0, 32, 190, 32, 190, ColorRGBA(248, 218, 156, 255), GameWindow)
        End If
        For i = 1 To 10
            ' The top three rows are yellow.
            If i < 4 Then
                TextColor = getColor.Yellow
            Else
                TextColor = dfColor
            End If
            Dim lvlText As String
            Dim posText As String
            Dim tmpPos As Tool

            With PlayerRank.Rank(RankTab).Players(i)

                ' Default wording: level text from IntValue and value from LngValue through
                ' GetCurrency. Tabs below that set other wording replace one or both.
                lvlText = GetText(503, CStr(.IntValue))
                posText = GetCurrency(.LngValue)
                If RankTab = MyRankType.Mining Then
                    lvlText = GetText(503, CStr(.IntValue))
                    ' tmpPos is the tool placed in the figures' hands, so each gathering list
                    ' pictures its own tool.
                    tmpPos = Tool.pickaxe
                ElseIf RankTab = MyRankType.Digging Then
                    lvlText = GetText(503, CStr(.IntValue))
                    tmpPos = Tool.none
                ElseIf RankTab = MyRankType.TreeCutting Then
                    lvlText = GetText(503, CStr(.IntValue))
                    tmpPos = Tool.hatchet
                ElseIf RankTab = MyRankType.Fishing Then
                    lvlText = GetText(503, CStr(.IntValue))
                    tmpPos = Tool.rod
                ElseIf RankTab = MyRankType.exploring Then
                    lvlText = GetText(503, CStr(.IntValue))
                    tmpPos = Tool.net
                ElseIf RankTab = MyRankType.trade Then
                    lvlText = GetText(503, CStr(.IntValue))
                    tmpPos = Tool.none
                ElseIf RankTab = MyRankType.Dojo Then
                    tmpPos = Tool.none
                    ' Dojo shows a stage label chosen by client language with IntValue as the
                    ' stage, and reads LngValue as minutes.
                    lvlText = String.Format("{0} {1}", IIf(GetClientLanguage() = MyLanguage.ES, "Esc.", "Stg."), .IntValue)
                    posText = formatMinutes(CInt(.LngValue))
                ElseIf RankTab = MyRankType.Honor Then
                    ' Honor and Quest take the level from Level and show IntValue unformatted as
                    ' the value.
                    lvlText = GetText(503, CStr(.Level))
                    posText = .IntValue.ToString
                ElseIf RankTab = MyRankType.Quest Then
                    lvlText = GetText(503, CStr(.Level))
                    posText = .IntValue.ToString
                Else
                    tmpPos = Tool.none
                End If

            End With

            Dim MyPos As Vector2

            ' Only rows 1 to 3 get a figure: the first in the middle and highest, the second to
            ' the left and the third to the right, each a little lower than the one before.
            Select Case i
                Case 1
                    MyPos = New Vector2(X + 83, Y - 134)
                Case 2
                    MyPos = New Vector2(X + 34, Y - 113)
                Case 3
                    MyPos = New Vector2(X + 132, Y - 105)
                Case Else
                    MyPos = Nothing
            End Select

            If Not IsNothing(MyPos) Then

                With PlayerRank.Rank(RankTab).Players(i)
                    ' Figures face direction 1 and wear the digging helmet only on the Digging
                    ' tab.
                    DrawCharacterPaperdoll(.sprite, .Hair, ConvStringToRGBA(.HairTint), .paperdoll, MyPos, tmpPos, RankTab = MyRankType.Digging, 1, .Classes)
                End With

            End If

            ' Tab 4 (ByPVP) and tabs above 11 draw no rows, only the title, the strip and the
            ' figures.
            Select Case RankTab
                Case 0, 1, 2, 3, 5 To 11

                    DrawFonte(String.Format("{0}. {1}", i, PlayerRank.Rank(RankTab).Players(i).Name), TextColor, X, Y + i * lineSpacing, 0, GameWindow, False, 1)
                    DrawFonte(lvlText, TextColor, X + 158, Y + i * lineSpacing, 0, GameWindow, False, 1)
                    DrawFonte(posText, TextColor, X + 210, Y + i * lineSpacing, 0, GameWindow, False, 1)

                    ' Class icons sit in Tex_Misc two places after the class number.
                    RenderTexture(Tex_Misc(PlayerRank.Rank(RankTab).Players(i).Classes + 2), X + 135, Y + i * lineSpacing + 1, 0, 0, 15, 15, 15, 15, dfColor, GameWindow)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Handles clicks on the window; only a left release changes anything. It checks the close
    ''' button first, then asks buttons 1 to 50 in turn and stops after the first that reports a
    ''' hit. Buttons 1 to 3 set RankSubTab and a first list, and buttons 5 to 10 pick a list within
    ''' that group.
    ''' </summary>
    Public Sub Input_Rank(myButton As Byte, Handle As Byte)

        Dim isFound As Boolean = False

        Select Case Handle
            Case InputTypes.MouseDown
                If Not HandleMouseDownByWindow(UIEnum.RANK, 50) Then
                    Select Case myButton
                        Case MOUSE.Left

                        Case MOUSE.Right

                    End Select
                End If
            Case InputTypes.MouseUp
                If myButton = MOUSE.Left Then
                    If Input_CloseButton(UIEnum.RANK, True) Then Exit Sub
                    For i = 1 To 50
                        Dim clickedButton As Integer = HandleMouseUpByWindow(UIEnum.RANK, i, isFound)

                        If clickedButton = GUIWindow(UIEnum.RANK).button(1) Then
                            RankTab = 0
                            RankSubTab = 2
                        ElseIf clickedButton = GUIWindow(UIEnum.RANK).button(2) Then
                            RankTab = 1
                            RankSubTab = 1
                        ElseIf clickedButton = GUIWindow(UIEnum.RANK).button(3) Then
                            RankTab = 2
                            RankSubTab = 0
                        ElseIf clickedButton = GUIWindow(UIEnum.RANK).button(5) Then
                            If Not RankSubTab = 1 Then
                                RankTab = 0
                            Else
                                RankTab = 1
                            End If
                        ElseIf clickedButton = GUIWindow(UIEnum.RANK).button(6) Then
                            If Not RankSubTab = 1 Then
                                RankTab = 9
                            Else
                                RankTab = 5
                            End If
                        ElseIf clickedButton = GUIWindow(UIEnum.RANK).button(7) Then
                            If Not RankSubTab = 1 Then
                                RankTab = 3
                            Else
                                RankTab = 7
                            End If
                        ElseIf clickedButton = GUIWindow(UIEnum.RANK).button(8) Then
                            If Not RankSubTab = 1 Then
                                RankTab = 8
                            Else
                                RankTab = 6
                            End If
                        ElseIf clickedButton = GUIWindow(UIEnum.RANK).button(9) Then
                            ' Buttons 9 and 10 act only in group 1, selecting exploring and trade;
                            ' in the other group they leave RankTab unchanged.
                            If RankSubTab = 1 Then
                                RankTab = 10
                            End If
                        ElseIf clickedButton = GUIWindow(UIEnum.RANK).button(10) Then
                            If RankSubTab = 1 Then
                                RankTab = 11
                            End If
                        End If

                        ' isFound is passed to HandleMouseUpByWindow, and the loop ends once it
                        ' comes back True.
                        If isFound Then
                            Exit For
                        End If
                    Next i

                ElseIf myButton = MOUSE.Right Then

                End If
        End Select
    End Sub

    ''' <summary>
    ''' Values count from 0 in order and are used as raw numbers by RankTab, Input_Rank and the
    ''' Select in DrawUI_Rank, so reordering members changes which list each button and row layout
    ''' uses. Count equals the number of lists, 18.
    ''' </summary>
    Public Enum MyRankType
        Level
        Digging

        Dojo
        Honor
        ByPVP
        Mining
        Fishing
        TreeCutting
        Quest
        Mastery
        exploring
        trade
        gold
        lastOnline
        guildsLastOnline
        guildsLevel
        challenger
        kills

        Count
    End Enum

#End Region

#Region "Structures"

    ''' <summary>
    ''' Rank holds one list per MyRankType value, and DrawUI_Rank reads Players 1 to 10 of the
    ''' selected list.
    ''' </summary>
    Public Structure PlayerRankRec
        Dim Rank() As RankByRec
        Dim MapRank() As MapRankRec
        Dim ByPVP As RankPVPRec
        Dim newspaper As RankByNewspaper
    End Structure

    ''' <summary>
    ''' One row of a list. IntValue and LngValue change meaning by tab: usually level and amount,
    ''' for Dojo stage and minutes, and for Honor and Quest IntValue is the value while Level gives
    ''' the level.
    ''' </summary>
    Public Structure PlayerRankDataRec
        Dim Name As String
        Dim HairTint As String
        Dim paperdoll() As Paperdoll
        Dim Sprite As Integer
        Dim Level As Integer
        Dim Classes As Integer
        Dim Hair As Integer
        Dim Digging As Integer
        Dim IntValue As Integer
        Dim Value As Long
        Dim LngValue As Long
    End Structure

    Public Structure PVPRankDataRec
        Dim Name As String
        Dim Classes As Integer
        Dim Kills As Integer
    End Structure

    Public Structure MapRankDataRec
        Dim Name As String
        Dim Classes As Integer
        Dim Score As Long
    End Structure

    Public Structure RankByNewspaper
        Dim name As String
        Dim hairColor As String
        Dim paperdoll() As Paperdoll

        Dim Sprite As Integer
        Dim Hair As Integer

        Dim Classes As Byte
    End Structure

    Public Structure RankPVPRec
        Dim PlayerMin As Integer
        Dim Players() As PVPRankDataRec
    End Structure

    Public Structure MapRankRec
        Dim PlayerPos As Byte
        Dim Players() As MapRankDataRec
    End Structure

    Public Structure RankByRec
        Dim MyPosition As Integer
        Dim Players() As PlayerRankDataRec
    End Structure

#End Region

End Module

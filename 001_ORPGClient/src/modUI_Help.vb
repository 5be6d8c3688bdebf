Module modUI_Help

    ''' <summary>
    ''' One help topic; Name and Text hold one string per client language, indexed by
    ''' GetClientLanguage.
    ''' </summary>
    Public Structure HelpRec
        Dim Name() As String
        Dim Text() As String
        Dim Image As Integer
    End Structure

    ''' <summary>
    ''' Highest topic index, so there are 30 topics (0–29).
    ''' </summary>
    Public MaxHelpItems As Byte = 29
    Public Help(0 To MaxHelpItems) As HelpRec
    Public HelpSelected As Integer
    ''' <summary>
    ''' Number of topic rows shown at once.
    ''' </summary>
    Public MaxHelpList As Byte = 14

    ' load help
    Public Sub LoadHelp()
        Dim Filename As String
        Dim Data As String
        Dim i As Integer

        Try

            Filename = GetAppPath() & "\data files\data\language\help.cfg"

            ' check if file exist
            If Not FileExist(Filename) Then
                Exit Sub
            Else

                Dim curFile As New clsBinary(Filename)
                Data = curFile.LoadFile()

            End If

            ' Replaces the whole array with whatever the file holds, so its length follows the
            ' file, not MaxHelpItems.
            Help = DirectCast(Newtonsoft.Json.JsonConvert.DeserializeObject(Data, GetType(HelpRec()), New Newtonsoft.Json.JsonSerializerSettings()), HelpRec())

            ' Resizes to exactly 30 topics, each with three language slots, so indexing by topic
            ' and language stays in range whether the file had fewer or more entries; extra
            ' entries are dropped.
            ReDim Preserve Help(0 To MaxHelpItems)

            For i = 0 To MaxHelpItems
                ReDim Preserve Help(i).Name(0 To 2)
                ReDim Preserve Help(i).Text(0 To 2)
            Next

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    ' save help
    Public Sub SaveHelp()
        Try

            Dim Filename = GetAppPath() & "\data files\data\language\help.cfg"
            Dim Data = Newtonsoft.Json.JsonConvert.SerializeObject(Help, Newtonsoft.Json.Formatting.Indented)

            If Not FileExist(Filename) Then
                ' Creates an empty file and releases its handle at once, so clsBinary can open it
                ' afterward.
                IO.File.Create(Filename).Dispose()
            End If

            Dim curFile As New clsBinary(Filename)
            curFile.SaveFile(Data)

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    Public Sub DrawUI_Help(X As Integer, Y As Integer, Size As Vector2)
        Dim W As Integer, H As Integer, I As Integer, ButtonColor As SFML.Graphics.Color

        W = Size.x
        H = Size.y

        RenderTexture(Tex_UI(GUIWindow(UIEnum.HELP).pic).graphic.texture, X, Y, 0, 0, W, H, W, H, dfColor, GameWindow)

        DrawUITitle(UIEnum.HELP, New Vector2(X, Y), Lang.Custom)

        For I = 1 To MaxHelpItems + 1
            If I > UI_Help.Scroll And I < UI_Help.Scroll + MaxHelpList + 1 Then

                ' HelpSelected holds the 1-based row number, matching how Input_Help stores it.
                ButtonColor = IIf(HelpSelected = I, getColor.Yellow, dfColor)
                ' A locked topic is gray even when it is selected.
                If Not CanShowHelp(I - 1) Then ButtonColor = getColor.Gray

                DrawFonte(ReplaceText(Help(I - 1).Name(GetClientLanguage), GetClassName(MyIndex)), ButtonColor, X + 19, Y + 20 + ((I - UI_Help.Scroll) * 18), 0, GameWindow,, 1)
            End If
        Next

        DrawScrollBar(New Vector2(X + 208, Y + 54), ColorRGBA(90, 20, 77, 255), UI_Help.Scroll, MaxHelpList + 2, 225)

    End Sub

    Function playerHasSpell(ByVal spellNum As Integer) As Boolean
        Dim i As Integer
        Dim result As Boolean = False
        ' Checks spell slots 1–42 only.
        For i = 1 To 42
            If PlayerSpells(i).Spell = spellNum Then
                result = True
                Exit For
            End If
        Next
        playerHasSpell = result
    End Function
    ''' <summary>
    ''' Topics not listed, including 11–14, are always shown; the others need a minimum level or,
    ''' for topic 10, spell 21.
    ''' </summary>
    Function CanShowHelp(ByVal helpNum As Byte)
        Select Case helpNum
            Case 4 'tractor
                Return Player(MyIndex).GetLevel() >= 5
            Case 10 'healing
                Return playerHasSpell(21)
            Case 15 'shop systems
                Return (Player(MyIndex).GetLevel >= 30)
            Case 16, 17 'armor & accessory upgrade
                Return (Player(MyIndex).GetLevel >= 5)
            Case 18 'quest system
                Return (Player(MyIndex).GetLevel >= 20)
            Case 11, 12, 13, 14 'Dungeons
        End Select
        Return True
    End Function

    Public Sub Input_Help(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim UIType As Integer
        Dim index As UShort
        Dim i As Integer
        Dim loopi As Boolean

        Select Case Handle
            Case CInt(ModEnumerations.WindowsEventType.STATUS_ON_MOUSEDOWN), CInt(ModEnumerations.WindowsEventType.STATUS_ON_RIGHT_MOUSEDOWN)


                UIType = UIEnum.HELP

                If Not HandleMouseDownByWindow(UIType, 50, index) Then
                    Dim X As Integer
                    Dim Y As Integer
                    Select Case myButton
                        Case 1
                            ' Hit-tests rows with the same layout as DrawUI_Help, scaled by
                            ' ScreenZoom, so a click box matches the drawn text.
                            For i = 1 To MaxHelpItems + 1

                                If i > UI_Help.Scroll And i < UI_Help.Scroll + MaxHelpList + 1 Then

                                    X = GetUIPos(ModEnumerations.UIEnum.HELP).x + (19 * ScreenZoom)
                                    Y = GetUIPos(ModEnumerations.UIEnum.HELP).y + (20 * ScreenZoom) + ((i - UI_Help.Scroll) * (18 * ScreenZoom))

                                    ' Each row's box is as wide as its displayed name and 10
                                    ' pixels tall before scaling.
                                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X, Y), New Vector2(CInt(GetFontWidth(ReplaceText(Help(i - 1).Name(GetClientLanguage), GetClassName(MyIndex)), 1) * ScreenZoom), CInt(10 * ScreenZoom)), False) Then

                                        If CanShowHelp(i - 1) Then
                                            ' Stores the 1-based row for highlighting but opens
                                            ' the tutorial for the 0-based topic index.
                                            HelpSelected = i
                                            CreateTutorial(i - 1)
                                            Exit For

                                        End If

                                    End If
                                End If

                            Next
                        Case 2
                    End Select
                End If

            Case CInt(ModEnumerations.WindowsEventType.STATUS_ON_MOUSEUP)

                If myButton = 1 Then 'left mouse button
                    If Input_CloseButton(ModEnumerations.UIEnum.HELP, True) Then Exit Sub

                    For i = 1 To 50
                        index = HandleMouseUpByWindow(UIEnum.HELP, i, loopi)

                        Select Case index
                            ' Window button 1 scrolls up and stops at 0.
                            Case GUIWindow(UIEnum.HELP).button(1)
                                If UI_Help.Scroll > 0 Then
                                    UI_Help.Scroll -= 1
                                End If
                            Case GUIWindow(UIEnum.HELP).button(2)
                                ' Scroll + 14 < 30 stops the scroll at 16, where the last row is I
                                ' = 30.
                                If UI_Help.Scroll < MaxHelpItems - 4 Then
                                    If UI_Help.Scroll + MaxHelpList < MaxHelpItems + 1 Then

                                        UI_Help.Scroll += 1

                                    End If
                                End If

                        End Select
                        If loopi Then Exit For
                    Next

                ElseIf myButton = 2 Then

                End If

        End Select
    End Sub
End Module

' Decodes server packets into client state for dialogue choices, admin lookup lists, script
' breakpoints, map events, condition and player variables, quest messages, puzzles, the player
' list, spell combos, tutorials, elements and rankings. Each handler copies the raw bytes into a
' ByteBuffer and reads a leading Long. If that Long does not match the expected ServerPackets id,
' the handler leaves; otherwise it reads fields in a fixed order that must match the server's
' write order exactly. Decoded values go into shared module state such as Choice, AdminInfo,
' Map.Temp.Events, PlayerVars, PlayPuzzle and PlayerRank. Packet_Choice and Packet_ClearChoice
' work together through ChoiceSelected: the first clears it when a dialog is filled, and the
' second only closes the dialog once it is set again.
Option Explicit On
Imports System.Security.Cryptography
Imports SFML.Graphics

Partial Module modHandleData

#Region "Incoming Packets"

    ''' <summary>
    ''' Builds the dialog from one of two layouts chosen by a leading flag. A plain dialog carries a
    ''' type byte, a UseVar flag, two shorts, a sprite and a string, and its text is picked by type.
    ''' A condition dialog carries a button count, two shorts, a Code flag and one button string per
    ''' button.
    ''' </summary>
    Private Sub Packet_Choice(ByVal data() As Byte)
        ' The selection index is 1-based, like ChoiceArray, so it restarts at the first button for
        ' every incoming choice.
        ChoiceKeySelect = 1
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SSendChoice Then Exit Sub
                Choice.isCondition = buffer.ReadBoolean(True)
                With Choice
                    ' Cleared for every dialog; only the yes/no type stores a non-zero pair here.
                    .ConditionLine = New Vector2(0, 0)
                    If Not .isCondition Then
                        Dim x As Byte = buffer.ReadByte(True)
                        Dim UseVar As Boolean = buffer.ReadBoolean(True)
                        ' The two shorts mean different things per dialog type: a quest and task
                        ' index pair, a text id with a zero second value, or a quest index alone.
                        Dim Switch As New Vector2(buffer.ReadShort(True), buffer.ReadShort(True))
                        .Sprite = buffer.ReadUShort(True)
                        Dim str As String = buffer.ReadString(True)

                        ' Defaults to a single button; ReDim to bound 1 gives slots 0 and 1, and
                        ' only slot 1 is filled.
                        .Max = 1
                        ReDim .ChoiceArray(.Max)
                        .ChoiceArray(.Max) = GetButtonName("Aceptar")
                        ' Every plain dialog keeps the raw pair in choiceText and choiceSelText,
                        ' whatever its type.
                        .choiceText = Switch.x
                        .choiceSelText = Switch.y
                        .DialogType = x
                        Select Case x
                            Case ChoiceEnum.DIALOG_MSG
                                ' With UseVar the task's Amount value becomes the dialog text.
                                If UseVar Then
                                    .choiceDialog = Quest(Switch.x).Task(Switch.y).Amount
                                Else
                                    ' Three-way pick: with both values non-zero, a quest talk line
                                    ' and its sprite are used. With only x set, text id x is
                                    ' formatted with str as its single argument, or with no
                                    ' arguments when str is empty. Otherwise str is shown as sent.
                                    ' Example: pair (5,0) with str "" gives GetText(5, Nothing).
                                    If Switch.x > 0 And Switch.y > 0 Then
                                        .Sprite = QuestTalk(Switch.x).Lang(1).Sprite(Switch.y)
                                        .choiceDialog = ReplaceTags(GetQuestTalk(Switch), Nothing)
                                    Else
                                        If Switch.x > 0 And Switch.y = 0 Then
                                            .choiceDialog = ReplaceTags(GetText(Switch.x,
                                                                     IIf(str <> "", {str}, Nothing)), Nothing)
                                        Else
                                            .choiceDialog = ReplaceTags(str, Nothing)
                                        End If
                                    End If
                                End If
                            Case ChoiceEnum.DIALOG_MSG_QUEST_END
                                ' The custom end quote is read from language slot 0 here, while
                                ' DIALOG_MSG_QUEST below uses the client language.
                                If UseVar And Quest(Switch.x).Task(Switch.y).EndQuote(0) <> "" Then
                                    str = Quest(Switch.x).Task(Switch.y).EndQuote(0)
                                    .choiceDialog = ReplaceTags(str, Nothing)
                                Else
                                    ' Fallback text is a fixed quest talk entry, shown with the
                                    ' task's first sprite and prefixed with the quest name.
                                    str = QuestTalk(10).Lang(1).Message(10)
                                    .Sprite = Quest(Switch.x).Task(Switch.y).Sprite(1)
                                    .choiceDialog = $"Misión {Quest(Switch.x).Name}: {ReplaceTags(str, Nothing)}"
                                End If
                            Case ChoiceEnum.DIALOG_MSG_QUEST
                                ' When the task has a quote in the client language, the quest and
                                ' task pair is passed to ReplaceTags as tag context.
                                If UseVar And Not String.IsNullOrEmpty(Quest(Switch.x).Task(Switch.y).EndQuote(GetClientLanguage)) Then
                                    str = Quest(Switch.x).Task(Switch.y).EndQuote(GetClientLanguage)
                                    .choiceDialog = ReplaceTags(str, New Tuple(Of UShort, Byte)(Switch.x, Switch.y))
                                Else
                                    str = QuestTalk(10).Lang(GetClientLanguage).Message(10)
                                    .Sprite = Quest(Switch.x).Task(Switch.y).Sprite(1)
                                    .choiceDialog = ReplaceTags(str, Nothing)
                                End If
                            Case ChoiceEnum.DIALOG_MSG_TALK
                                ' Scans tasks from 10 down to 1 and uses the highest-numbered task
                                ' whose order is above zero as tag context. If no task qualifies,
                                ' choiceDialog keeps whatever text it held before.
                                For i = 10 To 1 Step -1
                                    If Quest(Switch.x).Task(i).order > 0 Then
                                        .choiceDialog = ReplaceTags(str, New Tuple(Of UShort, Byte)(Switch.x, i))
                                        Exit For
                                    End If
                                Next
                            ' Visual Basic cases do not fall through, so this type gets only the
                            ' common fields set above and keeps the previous dialog text.
                            Case ChoiceEnum.DIALOG_MSG_ALWAYS
                            Case ChoiceEnum.DIALOG_MSG_QUEST_COMPLETED
                                ' Text 223 is formatted with the name of the NPC that owns the
                                ' quest and the quest name.
                                str = GetText(223, {Npc(Quest(Switch.x).Owner).name,
                                             GetQuestName(Switch.x)})
                                .choiceDialog = ReplaceTags(str, Nothing)
                            Case ChoiceEnum.DIALOG_YESNO_MSG
                                ' This is the only plain type with two buttons, and the only one
                                ' that keeps the incoming pair in ConditionLine.
                                .Max = 2
                                ReDim .ChoiceArray(.Max)
                                .ChoiceArray(1) = GetButtonName("Aceptar")
                                .ChoiceArray(2) = GetButtonName("Cancelar")
                                .choiceDialog = ReplaceTags(str, Nothing)
                                .ConditionLine = Switch
                            Case ChoiceEnum.QUEST_AVAILABLE
                                ' The template arguments come from StrArray, built from the
                                ' quest's required level, its name and two empty strings.
                                str = GetText(222, StrArray(2,
                                                         Quest(Switch.x).RequiredLevel,
                                                         GetQuestName(Switch.x),
                                                         "", ""))
                                .choiceDialog = ReplaceTags(str, Nothing)
                            Case ChoiceEnum.TALK
                                ' The first short is used as a text id, with the sent string as
                                ' its argument.
                                str = GetText(Switch.x, {str})
                                .choiceDialog = ReplaceTags(str, Nothing)
                            Case ChoiceEnum.Quest_ACCEPT_MSG
                                .choiceDialog = ReplaceTags(str, New Tuple(Of UShort, Byte)(Switch.x, Switch.y))
                        End Select
                    Else
                        If .isCondition = True Then
                            ' The button count comes from the packet, and the loop below reads
                            ' exactly that many strings. A count of 0 leaves ChoiceArray with only
                            ' slot 0 and the dialog with text but no buttons.
                            .Max = buffer.ReadByte(True)
                            Dim Condition As New Vector2(buffer.ReadShort(True), buffer.ReadShort(True))
                            .Code = buffer.ReadBoolean(True)

                            ' A set Code flag empties textCode before the dialog is shown.
                            If .Code Then textCode = ""
                            .choiceText = Condition.x
                            .choiceSelText = Condition.y
                            ' The dialog text is the quest talk line addressed by the condition
                            ' pair.
                            .choiceDialog = ReplaceTags(GetQuestTalk(New Vector2(.choiceText, .choiceSelText)), Nothing)
                            ReDim .ChoiceArray(.Max)
                            For x = 1 To .Max
                                .ChoiceArray(x) = GetButtonName(buffer.ReadString(True))
                            Next
                        End If
                    End If

                End With
            End Using

            ' GUIAction is only called while the dialog window is hidden, so a choice that arrives
            ' while it is shown just replaces the contents.
            If Not GUIWindow(UIEnum.DIALOG).Visible Then GUIAction(UIEnum.DIALOG, False, False)
            StopMovement()

            ' Packet_ClearChoice ignores clear requests until this flag is set again.
            ChoiceSelected = False
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The packet carries only its id. When a choice has been made, Choice is replaced by a fresh
    ''' ChoiceRec and the selection index returns to 1. If the dialog is visible, movement is
    ''' re-enabled and GUIAction is called for the dialog.
    ''' </summary>
    Private Sub Packet_ClearChoice(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SClearChoice Then Exit Sub
            End Using

            If ChoiceSelected Then
                ChoiceKeySelect = 1
                Choice = New ChoiceRec
                If GUIWindow(UIEnum.DIALOG).Visible Then
                    CanMoveNow = True
                    GUIAction(UIEnum.DIALOG, False, False)
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' A selector byte decides which list follows. Map, puzzle and party quest lists have fixed
    ''' lengths of 300, 50 and 10. Element and level lists carry their own upper bound first.
    ''' </summary>
    Private Sub Packet_GetAdminInfo(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SGetAdminInfo Then Exit Sub

                Dim i As Integer
                Select Case buffer.ReadByte(True)
                    Case ADMIN_SWITCH.ADM_MAP
                        ' ReDim without Preserve discards the old names. PlayersOfMap is not
                        ' resized here, so it must already have room for index 300.
                        ReDim AdminInfo.Map(300)
                        For i = 1 To 300
                            AdminInfo.Map(i) = buffer.ReadString(True)
                            AdminInfo.PlayersOfMap(i) = buffer.ReadUShort(True)
                        Next
                    Case ADMIN_SWITCH.ADM_PUZZLE
                        ReDim AdminInfo.Puzzle(50)
                        For i = 1 To 50
                            AdminInfo.Puzzle(i) = buffer.ReadString(True)
                        Next
                    Case ADMIN_SWITCH.ADM_PARTY_QUEST
                        ReDim AdminInfo.PartyQuest(10)
                        For i = 1 To 10
                            AdminInfo.PartyQuest(i) = buffer.ReadString(True)
                        Next
                    Case ADMIN_SWITCH.ADM_ELEMENT
                        ' The byte is the array's upper bound, and entries 1 through that bound
                        ' are read, leaving slot 0 empty. Example: a bound of 4 gives five slots
                        ' and four strings.
                        ReDim AdminInfo.Elements(buffer.ReadByte(True))
                        For i = 1 To UBound(AdminInfo.Elements)
                            AdminInfo.Elements(i) = buffer.ReadString(True)
                        Next
                    Case ADMIN_SWITCH.ADM_LEVEL
                        ' The UShort is the upper bound; each level entry from 1 upward is a Long.
                        ReDim AdminInfo.Level(0 To buffer.ReadUShort(True))
                        For i = 1 To UBound(AdminInfo.Level)
                            AdminInfo.Level(i) = buffer.ReadLong(True)
                        Next
                End Select

                ' Update is raised after any selector, including one that matched no case.
                AdminInfo.Update = True
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a line index and a call stack text. It then clears the breakpoint flag on that line of
    ''' the condition being edited and shows the stack in a message box.
    ''' </summary>
    Private Sub Packet_BreakPoint(ByVal data() As Byte)
        Dim Line As Integer
        Dim CallStack As String

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SBreakPoint Then Exit Sub
                Line = buffer.ReadInteger(True)
                CallStack = buffer.ReadString(True)
            End Using
            Condition(EditorIndex).Line(Line).BreakPoint = False
            MsgBox(CallStack)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The first UShort is the new upper bound of the event array, and the second is the index of
    ''' the event to overwrite. The sound flag is read last, and the sound plays only after the
    ''' buffer is closed.
    ''' </summary>
    Private Sub Packet_UpdateMapEvent(ByVal data() As Byte)
        Dim i As UShort
        Dim StartSFX As Boolean
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SUpdateMapEvent Then Exit Sub

                ' ReDim Preserve keeps existing events up to the new bound, and a smaller bound
                ' drops any events above it.
                ReDim Preserve Map.Temp.Events(buffer.ReadUShort(True))

                i = buffer.ReadUShort(True)
                With Map.Temp.Events(i)
                    .Mode = buffer.ReadByte(True)
                    .Sprite = buffer.ReadUShort(True)
                    .Mask = buffer.ReadByte(True)
                    .Name = buffer.ReadString(True)
                    .Pos = New Vector2(buffer.ReadUShort(True), buffer.ReadUShort(True))
                    .myFrame = New Vector2(buffer.ReadUShort(True), buffer.ReadUShort(True))
                    .Offset = New Vector2(buffer.ReadUShort(True), buffer.ReadUShort(True))
                    .Width = buffer.ReadUShort(True)
                    .Height = buffer.ReadUShort(True)
                    StartSFX = buffer.ReadBoolean(True)
                End With
            End Using
            ' The sound plays only when the server sets the flag for this update.
            If StartSFX Then PlaySound("chest_open.wav")
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads exactly 100 strings into ConditionVars slots 1 to 100, in order.
    ''' </summary>
    Private Sub Packet_SendConditionVar(ByVal data() As Byte)

        Using buffer As New ByteBuffer
            buffer.WriteBytes(data)

            If buffer.ReadLong(True) <> ServerPackets.SSendConditionVar Then Exit Sub

            For i = 1 To 100
                ConditionVars(i) = buffer.ReadString(True)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Index 0 means a full refresh: 100 bytes fill PlayerVars 1 to 100. Any other index is
    ''' followed by a single byte for that slot. Example: index 7 writes one byte into
    ''' PlayerVars(7).
    ''' </summary>
    Private Sub Packet_SendPlayerVars(ByVal data() As Byte)
        Dim Index As UShort, Max As UShort
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SSendPlayerVars Then Exit Sub

                Index = buffer.ReadByte(True)
                Select Case Index
                    Case 0
                        For Max = 1 To 100
                            PlayerVars(Max) = buffer.ReadByte(True)
                        Next
                    Case Else
                        PlayerVars(Index) = buffer.ReadByte(True)
                End Select
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a message, a colour string and a language index. A non-custom index is used as a text
    ''' template with the message as its argument; Lang.Custom shows the message as sent.
    ''' </summary>
    Private Sub Packet_QuestMsg(ByVal data() As Byte)
        Try
            Dim Msg As String
            Dim LangIndex As Lang
            Dim Color As Color
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SQuestMsg Then Exit Sub

                Msg = buffer.ReadString(True)
                Color = ConvStringToRGBA(buffer.ReadString(True))
                LangIndex = buffer.ReadShort(True)
            End Using

            If LangIndex <> Lang.Custom Then
                CreateTaskMsg(GetText(LangIndex, {Msg}), Color)
            Else
                CreateTaskMsg(Msg, Color)
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The puzzle index and the puzzle body come from the same buffer, so CheckPacket must read the
    ''' index before PuzzleData reads the rest.
    ''' </summary>
    Sub Packet_UpdatePuzzle(ByVal data() As Byte)
        Dim i As Integer
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SUpdatePuzzle Then Exit Sub

                CheckPacket(buffer, i, False)

                PuzzleData(buffer, i, False)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod.Name, False)
        End Try
    End Sub

    ''' <summary>
    ''' Field order is a count, the puzzle index, the stored status, and a flag telling whether grid
    ''' data follows. Without the flag, only the status of PlayPuzzle(i) changes.
    ''' </summary>
    Private Sub Packet_UpdatePuzzleCache(ByVal data() As Byte)
        Dim n As UShort, i As UShort, Status As Boolean
        Dim Point As New Vector2(0, 0)
        Dim SwitchPos As New Vector2(0, 0)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SUpdatePuzzleCache Then Exit Sub

                CheckPacket(buffer, n, False)
                CheckPacket(buffer, i, False)
                With PlayPuzzle(i)
                    CheckPacket(buffer, .Status, False)
                    CheckPacket(buffer, Status, False)

                    If Status Then
                        ' The three Vector2 fields are created when empty so CheckPacket has an
                        ' object to fill.
                        If IsNothing(.Data.Size) Then .Data.Size = New Vector2(0, 0)
                        If IsNothing(.Data.Point) Then .Data.Point = New Vector2(0, 0)
                        If IsNothing(.Data.SwitchPos) Then .Data.SwitchPos = New Vector2(0, 0)
                        CheckPacket(buffer, .Data.Size, False)
                        CheckPacket(buffer, .Data.Point, False)
                        CheckPacket(buffer, .Data.SwitchImage, False)
                        CheckPacket(buffer, .Data.SwitchPos, False)
                        ' The grid is rebuilt only when both sizes are positive, read with x outer
                        ' and y inner, five fields per cell. Example: a 2 by 3 size gives six
                        ' cells and thirty reads. A zero size keeps the previous Cube.
                        If .Data.Size.x > 0 And .Data.Size.y > 0 Then
                            ReDim .Data.Cube(.Data.Size.x, .Data.Size.y)
                            For x = 1 To .Data.Size.x
                                For y = 1 To .Data.Size.y
                                    CheckPacket(buffer, .Data.Cube(x, y).Image, False)
                                    CheckPacket(buffer, .Data.Cube(x, y).Block, False)
                                    CheckPacket(buffer, .Data.Cube(x, y).Move, False)
                                    CheckPacket(buffer, .Data.Cube(x, y).Switch, False)
                                    CheckPacket(buffer, .Data.Cube(x, y).Key, False)
                                Next
                            Next
                        End If
                    End If
                End With
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

#Region "Players"

    ''' <summary>
    ''' Reads a player index and an action. A packet about the local player is treated as Clear and
    ''' wipes every player slot. PlayerChange is ignored, and Quit clears only the named player.
    ''' </summary>
    Sub Packet_UpdatePlayerList(ByVal data() As Byte)
        Dim r As SByte
        Dim i As Integer, n As UShort

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SPlayerList Then Exit Sub
                n = buffer.ReadUShort(True)
                r = buffer.ReadSByte(True)
                If n = MyIndex Then r = PacketList.Clear
            End Using

            Select Case r
                Case PacketList.Clear
                    For i = 1 To MAX_PLAYERS
                        ClearPlayer(i)
                    Next
                Case PacketList.PlayerChange
                    Exit Sub
                Case PacketList.Quit
                    ClearPlayer(n)
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Reads the combo count, 18 combo spell numbers and 3 cached spell numbers. Afterwards each
    ''' cached entry copies its level requirement and frame from the Spell table, so those spells
    ''' must exist in the table.
    ''' </summary>
    Private Sub Packet_Combo(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SCombo Then Exit Sub

                Player(MyIndex).pComboCount = buffer.ReadByte(True)

                For i As Integer = 1 To 18
                    PlayerCombo(i).Num = buffer.ReadUShort(True)
                Next

                For i As Integer = 1 To 3
                    ComboCache(i).Num = buffer.ReadUShort(True)
                Next
            End Using

            For i As Integer = 1 To 3
                ComboCache(i).Require = Spell(ComboCache(i).Num).LevelReq
                ComboCache(i).Anim = Spell(ComboCache(i).Num).Frame
            Next
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' In demo mode the packet is dropped before it is read.
    ''' </summary>
    Private Sub Packet_Tutorial(ByVal data() As Byte)
        Try
            If ServerOption.Demo Then Exit Sub
            Dim Index As UShort
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.STutorial Then Exit Sub
                Index = buffer.ReadUShort(True)
            End Using
            CreateTutorial(Index)
            ' Tutorial 0 also opens the key settings window when it is hidden.
            If Index = 0 Then
                If Not GUIWindow(UIEnum.KEYSETTING).Visible Then
                    GUIAction(UIEnum.KEYSETTING, False, False)
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads an element id, then a count of element and icon pairs. A non-zero id adds a right-side
    ''' log entry named after the element, with the icon of the matching slot.
    ''' </summary>
    Private Sub Packet_PlayerElement(ByVal data() As Byte)
        Dim i As Integer
        Dim Sprite As Integer
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SPlayerElement Then Exit Sub

                i = buffer.ReadUShort(True)

                PlayerClasses.Mage.ElementCount = buffer.ReadByte(True)
                If PlayerClasses.Mage.ElementCount > 0 Then
                    For Index As Integer = 1 To PlayerClasses.Mage.ElementCount
                        PlayerElement(Index).Num = buffer.ReadUShort(True)
                        PlayerElement(Index).Icon = buffer.ReadUShort(True)
                    Next
                End If
            End Using
            If i > 0 Then
                ' Only the first four slots are searched; with no match, Sprite stays 0.
                For index As Integer = 1 To 4
                    If PlayerElement(index).Num = i Then
                        Sprite = PlayerElement(index).Icon
                        Exit For
                    End If
                Next

                CreateRightLog(GetEnumName(i, GetType(Elements)),
                               GetText(185, Nothing),
                                RightChatEnum.Element, Sprite)
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Three header fields decide the layout. The newspaper layout holds one profile with 17
    ''' paperdoll slots. PVP holds four name, kills and class entries and then exits. Other types
    ''' first carry a map index, and a class ranking may follow.
    ''' </summary>
    Private Sub Packet_PlayerRank(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SPlayerRank Then Exit Sub

                Dim RankType As Byte = buffer.ReadByte(True)
                Dim Newspaper As Boolean = buffer.ReadBoolean(True)
                Dim all_Class As Boolean = buffer.ReadBoolean(True)
                If Newspaper Then
                    With PlayerRank.newspaper
                        .name = buffer.ReadString(True)
                        ReDim .paperdoll(16)
                        For Slot = 0 To 16
                            .paperdoll(Slot).sprite = buffer.ReadUShort(True)
                            .paperdoll(Slot).color = ConvStringToRGBA(buffer.ReadString(True))
                        Next
                        .Hair = buffer.ReadUShort(True)
                        .hairColor = buffer.ReadString(True)
                        .Sprite = buffer.ReadUShort(True)
                        .Classes = buffer.ReadByte(True)
                    End With
                Else
                    Select Case RankType
                        Case RankEnum.PVP
                            For i = 1 To 4
                                With PlayerRank.ByPVP.Players(i)
                                    .Name = buffer.ReadString(True)
                                    .Kills = buffer.ReadInteger(True)
                                    .Classes = buffer.ReadByte(True)
                                End With
                            Next
                            Exit Sub
                        Case Else
                            ' Any non-PVP type carries this Short. A map index gives four map
                            ' score entries, restarts MapRankTimer at 60 and exits. A value of -1
                            ' falls through to the class ranking.
                            Dim Map As Short = buffer.ReadShort(True)
                            If Not Map = -1 Then
                                MapRankTimer = 60
                                For i = 1 To 4
                                    With PlayerRank.MapRank(Map).Players(i)
                                        .Name = buffer.ReadString(True)
                                        .Classes = buffer.ReadByte(True)
                                        .Score = buffer.ReadLong(True)
                                    End With
                                Next
                                Exit Sub
                            End If
                    End Select

                    Dim startIndex As Byte
                    Dim endIndex As Byte

                    ' With all_Class set, classes 0 to 11 are read, twelve blocks of ten.
                    ' Otherwise only the block for RankType is read. Example: RankType 3 without
                    ' all_Class fills Rank(3) only.
                    If all_Class Then
                        startIndex = 0
                        endIndex = 11
                    Else
                        startIndex = RankType
                        endIndex = RankType
                    End If

                    For rankClass As Byte = startIndex To endIndex
                        For RankingPosition As Integer = 1 To 10
                            With PlayerRank.Rank(rankClass)
                                .Players(RankingPosition).Name = buffer.ReadString(True)
                                For i As Integer = 0 To 16
                                    .Players(RankingPosition).paperdoll(i).sprite = buffer.ReadUShort(True)
                                    .Players(RankingPosition).paperdoll(i).color = ConvStringToRGBA(buffer.ReadString(True))
                                Next
                                .Players(RankingPosition).Level = buffer.ReadUShort(True)
                                .Players(RankingPosition).Classes = buffer.ReadByte(True)
                                .Players(RankingPosition).Hair = buffer.ReadUShort(True)
                                .Players(RankingPosition).HairTint = buffer.ReadString(True)
                                .Players(RankingPosition).Sprite = buffer.ReadUShort(True)
                                .Players(RankingPosition).IntValue = buffer.ReadInteger(True)
                                .Players(RankingPosition).LngValue = buffer.ReadLong(True)
                                ' MyPosition is set when an entry's name matches the local player;
                                ' if the player is absent, it keeps its earlier value.
                                If .Players(RankingPosition).Name = Player(MyIndex).GetName Then
                                    .MyPosition = RankingPosition
                                End If
                            End With
                        Next
                    Next
                End If
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub


#End Region

End Module

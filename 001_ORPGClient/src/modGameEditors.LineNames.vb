' Builds the one-line preview text that the condition editor shows for a single line of a
' condition script. The function reads Condition(Index).Line(Line) and copies up to five stored
' variables into strings. It then checks them according to the line's kind and action and returns
' either pseudo-code such as " If GetPlayerItem(name) = 3 Then  Next Line #4" or a "Syntaxis
' Error" message. Many previews show live client values next to the stored ones, such as the local
' player's class, map, level or position. The modifier and target text come from the combo boxes
' on frmEditor_Condition. Lines should be rendered in order, because a Choice line sets
' modGlobals.maxChoiceLine and later choice-flagged lines count it down, and most branches also
' read the flags of the line before.
Partial Module modGameEditors

    ''' <summary>
    ''' Returns the preview text for line Line of condition Index. Error results return as soon as
    ''' they are found, so they never get the " Then"/" : " suffix or the final End Code/Next Line
    ''' check.
    ''' </summary>
    Function GetLineName(Index As Integer, Line As Byte) As String

        ' Valid condition numbers are 1 to 500. Outside that range the function exits without
        ' assigning a result, so the caller gets Nothing rather than an error string.
        If Index = 0 OrElse Index > 500 Then Exit Function

        ' ValueStr has slots 0 to 5, but only 1 to 5 are used, matching the five Var/VarType pairs
        ' of a line. ValNum starts at 0 on every call and is only used to count free inventory
        ' slots.
        Dim TextLine As String, ValueStr(5) As String, Expression As String, I As Integer, Target As String,
            ModifierName As String, ValNum As Integer

        Dim CondPart As String = ""

        ' Every dotted member below (.Var, .VarType, .Modifier, .ActionType, .EndCode and so on)
        ' belongs to this one line record.
        With Condition(Index).Line(Line)

            ' Normalises all five variables to text first, so that each action branch below can
            ' test them the same way.
            For I = 1 To 5

                ' A VarType outside the listed cases leaves the slot as Nothing. VB string
                ' comparison treats Nothing as "", so such a slot fails the ValueStr(I) = ""
                ' checks but passes checks against the literal text "Nothing".
                Select Case .VarType(I)

                    ' The literal word "Nothing" is the marker every branch tests for to mean
                    ' "variable not set".
                    Case Condition_VarType.Nothing_
                        ValueStr(I) = "Nothing"

                    Case Condition_VarType.GetNumber,
                     Condition_VarType.GetBoolean,
                     Condition_VarType.GetString,
                     Condition_VarType.GetVector,
                     Condition_VarType.Constant

                        ' Numbers, booleans, strings, vectors and constants are all kept as their
                        ' stored text. Vectors stay as text until a branch parses them with
                        ' StringToVectorXY, and numbers are converted implicitly wherever they are
                        ' compared with a number.
                        ValueStr(I) = .Var(I)

                End Select

            Next

            ' The stored modifier is used as an index into the editor's modifier combo box, so
            ' that list must already be filled. The leading space is part of the spacing of every
            ' condition string below.
            ModifierName = " " & frmEditor_Condition.cmbModifier.Items(.Modifier).ToString()
            ' The stored target is used as an index into the target combo box. Only action lines
            ' and the party-quest checks print it.
            Target = frmEditor_Condition.cmbToEntity.Items(.ToEntity).ToString()
            CondPart = ""
            Expression = ""

            ' This is the jump part that is appended after a successful condition or action. For
            ' example, NextLine 4 gives "Next Line #4". The final check below rejects lines that
            ' set both End Code and a Next Line.
            If .EndCode = True Then
                TextLine = "End Code"
            Else
                TextLine = "Next Line #" & .NextLine
            End If

            ' .Void selects the kind of line: condition, action, repeat, choice, continue or tag.
            ' Within the condition, action and tag kinds, .ActionType then selects the specific
            ' check or command. In a Choice line, .ActionType is read as a count instead.
            Select Case .Void

                ' A None line renders as an empty string unless the End Code/Next Line conflict
                ' below replaces it.
                Case ActionType.None '0

                ' Conditions start with " If". The prefix may then be replaced by a choice number
                ' or by the Else/And/Or linkage taken from the previous line.
                Case ActionType.Condition '1
                    CondPart = " If"

                    ' While a Choice line's counter is above zero, the previous line's Else/And/Or
                    ' flags are ignored. A choice-flagged line gets "Choice #n" in front of " If"
                    ' and uses up one count, and any other line keeps plain " If".
                    If modGlobals.maxChoiceLine > 0 Then
                        If .IsChoice Then
                            ' The number shown is the counter before it is decremented, so choices
                            ' are numbered downward. With a counter of 3, three choice lines show
                            ' "Choice #3 If", "Choice #2 If" and "Choice #1 If". The count is used
                            ' up even if this line then fails validation.
                            CondPart = "Choice #" & maxChoiceLine & CondPart
                            modGlobals.maxChoiceLine -= 1
                        End If
                    Else

                        ' The previous line's flags are tested in the order Else, And, Or, and the
                        ' first one set wins. This reads Line - 1, so the preview depends on the
                        ' line above as well as on this one.
                        If Condition(Index).Line(Line - 1).ElseCode Then
                            CondPart = " Else"
                        ElseIf Condition(Index).Line(Line - 1).AndCode Then
                            CondPart = " And"
                        ElseIf Condition(Index).Line(Line - 1).OrCode Then
                            CondPart = " Or"
                        End If

                    End If

                    Select Case .ActionType

                        ' Compares an equipment slot (variable 1) with an item number (variable
                        ' 2). Both must be set, the second must be a number, and the slot may not
                        ' be above 16.
                        Case Condition_Action.GetPlayerEquipment

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' Only the item variable's type is checked here. The slot is checked
                            ' by value on the next test.
                            If .VarType(2) <> Condition_VarType.GetNumber Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            ' The text is converted to a number for the comparison, so for example
                            ' "17" is rejected and "16" passes.
                            If ValueStr(1) > 16 Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            ' Shows the slot name and the name of the item the local player
                            ' currently has in that slot, for example "
                            ' GetPlayerEquipment(slot[current item])  = ". The double space comes
                            ' from ModifierName's own leading space.
                            CondPart &= String.Format(" GetPlayerEquipment({0}[{1}]) {2} ", GetEquipmentName(ValueStr(1)),
                                                                                    Item(Player(MyIndex).GetEquipmentId(
                                                                                        CInt(ValueStr(1)))).Name,
                                                                                    ModifierName)

                            ' Item 0 is printed as the digit 0 instead of being looked up, so an
                            ' empty slot reads as "= 0" and not as the name of item 0.
                            If ValueStr(2) = 0 Then
                                CondPart &= ValueStr(2)
                            Else
                                CondPart &= Item(ValueStr(2)).Name
                            End If

                        ' Compares the local player's class with up to three class numbers joined
                        ' by " Or ". Only the first is required.
                        Case Condition_Action.GetPlayerClass

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= " GetPlayerClass(" & Classes(Player(MyIndex).GetClass()).Name & ")" & ModifierName &
                                        " " & Classes(ValueStr(1)).Name

                            ' Optional alternatives in variables 2 and 3 are added only when they
                            ' are neither the "Nothing" marker nor empty. For example, classes 1,
                            ' 2 and an unset third give "name1 Or name2".
                            For I = 2 To 3

                                If ValueStr(I) <> "Nothing" And ValueStr(I) <> "" Then
                                    CondPart &= " Or " & Classes(ValueStr(I)).Name
                                End If

                            Next

                        ' Compares how many of an item the player holds. The item number may not
                        ' exceed 2000, and the amount in variable 2 is printed as it is.
                        Case Condition_Action.GetPlayerItem

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If ValueStr(1) > 2000 Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= " GetPlayerItem(" & Item(ValueStr(1)).Name & ")" & ModifierName & " " &
                                        ValueStr(2)
                        ' Needs all three variables. Variable 2 is printed inside the call next to
                        ' the item name, and variable 3 is the value being compared.
                        Case Condition_Action.GetPlayerItemValue

                            For I = 1 To 3

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            CondPart &= " GetPlayerItemValue(" & Item(ValueStr(1)).Name & ", " & ValueStr(2) & ")" &
                                        ModifierName & " " & ValueStr(3)
                        ' A single level check that can be shown as a mastery check instead,
                        ' depending on variable 2.
                        Case Condition_Action.GetPlayerLevel

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            Dim IsMastery As Boolean

                            ' Mastery mode is chosen only when variable 2 reads "true" in any
                            ' letter case. An empty or missing variable 2 leaves the default
                            ' False, so the line shows as GetPlayerLevel.
                            If Not String.IsNullOrEmpty(ValueStr(2)) Then _
                                IsMastery = (ValueStr(2).ToLower() = "true")

                            ' The live value shown in brackets is always GetLevel of the local
                            ' player, in both modes. Only the function name shown changes.
                            CondPart &= String.Format(" {0}({1}) {2} {3}", IIf(IsMastery, "GetPlayerMastery", "GetPlayerLevel"),
                                                                   Player(MyIndex).GetLevel, ModifierName, ValueStr(1))

                        ' This action is rendered as a player or local variable comparison. It
                        ' only accepts the "=" modifier and needs all three variables set.
                        Case Condition_Action.GetPlayerPVP

                            ' The leading space is trimmed from ModifierName before it is compared
                            ' with "=".
                            If Trim$(ModifierName) <> "=" Then
                                CondPart = " Syntaxis Error: Cannot use another modifier than '=' on a Boolean condition"
                                Return CondPart
                            End If

                            For I = 1 To 3

                                If ValueStr(I) = "Nothing" Or ValueStr(I) = "" Then
                                    CondPart = " Syntaxis Error: Variable " & I & " is nothing"
                                    Return CondPart
                                End If

                            Next

                            ' Variable 3 must be a number because it decides between player and
                            ' local variable below. Variable 1 is the variable index, which may
                            ' not exceed 100.
                            If .VarType(3) <> Condition_VarType.GetNumber Then
                                CondPart = "Syntaxis Error: The first var type need to be a Integer"
                                Return CondPart
                            ElseIf ValueStr(1) = "" OrElse ValueStr(1) > 100 Then
                                CondPart = " Syntaxis Error: First var greather than the limit (" & 100 & ")"
                                Return CondPart
                            End If

                            ' A selector of 0 shows the named player variable from ConditionVars,
                            ' and any other value shows the raw local variable number. For
                            ' example, selector 1 with index 7 shows " GetLocalVariable(7) =
                            ' value".
                            If ValueStr(3) = 0 Then
                                CondPart = CondPart & " GetPlayerVariable(" & ConditionVars(ValueStr(1))
                            Else
                                CondPart = CondPart & " GetLocalVariable(" & ValueStr(1)
                            End If

                            CondPart = CondPart & ")" & ModifierName & " " & ValueStr(2)

                        ' Compares a quest number (1 to 255) with a quest status constant, with an
                        ' optional second status joined by " Or ".
                        Case Condition_Action.GetPlayerQuest

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Or ValueStr(I) = "" Then
                                    CondPart = " Syntaxis Error: Variable " & I & " is nothing"
                                    Return CondPart
                                End If

                            Next

                            If ValueStr(1) > 255 Then
                                CondPart = " Syntaxis Error: First var greather than the limit (" & 255 & ")"
                                Return CondPart
                            End If

                            ' The status must be stored as a Constant so that GetVarConsName can
                            ' turn it into a readable name through QuestManager.ToGreatQuest.
                            If .VarType(2) <> Condition_VarType.Constant Then
                                CondPart = "Syntaxis Error: The second var type need to be a Constant"
                                Return CondPart
                            End If

                            CondPart &= " GetPlayerQuest(" & Quest(ValueStr(1)).Name & ")" & ModifierName & " " &
                                        GetVarConsName(QuestManager.ToGreatQuest, ValueStr(2))

                            ' The third variable is only shown when it is also a Constant and set.
                            ' If either condition fails, it is silently left out rather than
                            ' treated as an error.
                            If .VarType(3) = Condition_VarType.Constant AndAlso ValueStr(3) <> "Nothing" Then
                                CondPart &= " Or " & GetVarConsName(QuestManager.ToGreatQuest, ValueStr(3))
                            End If


                        ' Variable 1 may not exceed 5, and variable 2 must be a Boolean. Variable
                        ' 1 is not tested for the "Nothing" marker before the numeric comparison.
                        Case Condition_Action.GetTravel

                            If ValueStr(1) > 5 Then
                                CondPart = " Syntaxis Error: First var greather than the limit (" & CByte(5) & ")"
                                Return CondPart
                            End If

                            If .VarType(2) <> Condition_VarType.GetBoolean Then
                                CondPart = "Syntaxis Error: The second var type need to be a Boolean"
                                Return CondPart
                            End If

                            CondPart &= " GetTravel(" & ValueStr(1) & ")" & ModifierName & " " & ValueStr(2)

                        ' Shows the local player's current map next to the map number stored in
                        ' variable 1.
                        Case Condition_Action.GetPlayerMap

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= " GetPlayerMap(" & Player(MyIndex).GetMap & ")" & ModifierName & " " & ValueStr(1)

                        ' Variable 1 is a vector whose x and y become the lower and upper bound
                        ' shown as "x To y". Variable 2 is the number the random result is
                        ' compared with.
                        Case Condition_Action.GetRandomNumber

                            For I = 1 To 2

                                If ValueStr(1) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' The number type of variable 2 is checked before the vector type of
                            ' variable 1, so a line with both wrong reports the first message.
                            If .VarType(2) <> Condition_VarType.GetNumber Then
                                CondPart = "Syntaxis Error: The second var type need to be a Integer"
                                Return CondPart
                            ElseIf .VarType(1) <> Condition_VarType.GetVector Then
                                CondPart = "Syntaxis Error: The second var type need to be a Vec"
                                Return CondPart
                            End If

                            Dim VectorXY = StringToVectorXY(ValueStr(1))

                            CondPart &= String.Format(" GetRandomNumber({0} To {1})", VectorXY.x, VectorXY.y) & ModifierName & " " & ValueStr(2)

                        ' Only the recipe number is needed. Int converts the text and truncates it
                        ' before it is used as the Crafting index, and no modifier or compared
                        ' value is printed.
                        Case Condition_Action.GetPlayerRecipe

                            For I = 1 To 1

                                If ValueStr(I) = "Nothing" OrElse ValueStr(I) = "" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            CondPart &= String.Format(" GetPlayerRecipe({0}) ", Crafting(Int(ValueStr(1))).Name)

                        ' Compares the local player's race with up to three race numbers.
                        ' Additional races are joined by " Or ", the same way as in the class
                        ' check.
                        Case Condition_Action.GetPlayerRace

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            ' Race starts empty and is passed to GetPlayerRace with MyIndex.
                            ' Whatever it holds afterwards is printed as the current race.
                            Dim Race As String = ""

                            GetPlayerRace(MyIndex, Race)
                            CondPart &= " GetPlayerRace(" & Race & ")" & ModifierName & " " & GetRaceName(ValueStr(1))

                            For I = 2 To 3

                                If ValueStr(I) <> "Nothing" And ValueStr(I) <> "" Then
                                    CondPart &= " Or " & GetRaceName(ValueStr(I))
                                End If

                            Next

                        ' Variable 1 must be a Boolean. Both the current DayTime and the stored
                        ' value are shown through GetDayName.
                        Case Condition_Action.GetDay

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            If Condition(Index).Line(Line).VarType(1) <> Condition_VarType.GetBoolean Then
                                CondPart = "Syntaxis Error: The first var type need to be a Boolean"
                                Return CondPart
                            End If

                            ' Convert.ToBoolean parses the stored text, for example "True" or
                            ' "False", before it is passed to GetDayName.
                            CondPart &= String.Format(" GetDay({0})", GetDayName(DayTime)) & ModifierName & " " & GetDayName(Convert.ToBoolean(ValueStr(1)))

                        ' Variable 1 is a direction number and variable 2 a position vector. The
                        ' preview prints the stored position and direction first, then the
                        ' player's live position and direction after the modifier.
                        Case Condition_Action.GetPlayerPos

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" OrElse ValueStr(I) = "" Then
                                    CondPart = " Syntaxis Error: Variable " & I & " is nothing"
                                    Return CondPart
                                End If

                            Next

                            If .VarType(2) <> Condition_VarType.GetVector Then
                                CondPart = "Syntaxis Error: The second var type need to be a Vector"
                                Return CondPart
                            End If

                            ' Int truncates the direction text to a whole number for GetDirName.
                            Dim Dir = Int(ValueStr(1))
                            Dim vect = StringToVectorXY(ValueStr(2))

                            If Condition(Index).Line(Line).VarType(2) <> Condition_VarType.GetVector Then
                                CondPart = "Syntaxis Error: The second var type need to be a Vector"
                                Return CondPart
                            End If

                            ' Str puts a leading space before non-negative numbers, so a position
                            ' of 5 prints as "X: 5".
                            CondPart &= " GetPlayerPos(X:" & Str(vect.x) & ",Y:" & Str(vect.y) & ", Dir:" &
                                        GetDirName(Dir) & ")" &
                                        ModifierName & " X:" & Str(Player(MyIndex).Pos.x) & ", Y:" &
                                        Str(Player(MyIndex).Pos.y) &
                                        ", " & GetDirName(Player(MyIndex).dir)

                        ' The current sex comes from CharData(SelectedChar), the character chosen
                        ' on the selection screen, not from Player(MyIndex).
                        Case Condition_Action.GetPlayerSex

                            If ValueStr(1) = "Nothing" OrElse ValueStr(1) = "" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            If Condition(Index).Line(Line).VarType(1) <> Condition_VarType.GetNumber Then
                                CondPart = "Syntaxis Error: The first var type need to be a Int"
                                Return CondPart
                            End If

                            CondPart &= " GetPlayerSex(" & GetPlayerSexName(CharData(SelectedChar).Sex) & ")" & ModifierName & " " & GetPlayerSexName(ValueStr(1))
                        ' Compares the current task of a quest with a task number. An optional
                        ' alternative task in variable 3 is added with " Or ".
                        Case Condition_Action.GetPlayerQuestTask

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' GetPlayerQuestNum maps the quest number to the index into
                            ' PlayerQuest whose ActualTask is shown as the player's current task.
                            Dim QuestNum = GetPlayerQuestNum(MyIndex, Int(ValueStr(1)))

                            CondPart &= String.Format(" GetPlayerQuestTask({0} {1}) {2} {3}", GetQuestName(Int(ValueStr(1))),
                                                                                      PlayerQuest(QuestNum).ActualTask,
                                                                                      ModifierName, ValueStr(2))

                            I = 3

                            If ValueStr(I) <> "Nothing" And ValueStr(I) <> "" Then
                                CondPart &= " Or " & ValueStr(3)
                            End If

                        ' Both variables must be set. The puzzle and the compared value are read
                        ' straight from .Var, not from ValueStr.
                        Case Condition_Action.GetPuzzleStatus

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' The puzzle number is read from .Var at the position equal to the
                            ' numeric value of Condition_VarType.GetNumber, not at a loop index.
                            Dim PuzzleNum As String = .Var(Condition_VarType.GetNumber)

                            ' Shows the puzzle name from AdminInfo.Puzzle, then its number, then
                            ' the modifier and raw variable 2.
                            CondPart &= String.Format(" GetPuzzleStatus({0}, {1})", AdminInfo.Puzzle(PuzzleNum), PuzzleNum) & ModifierName & " " & .Var(2)

                        ' Variable 1 must be a Boolean. The current leader's name from
                        ' GetPlayerPartyLeaderName is shown for comparison.
                        Case Condition_Action.GetPlayerPartyLeader

                            If ValueStr(1) = "Nothing" OrElse ValueStr(1) = "" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            If Condition(Index).Line(Line).VarType(1) <> Condition_VarType.GetBoolean Then
                                CondPart = "Syntaxis Error: The first var type need to be a Bool"
                                Return CondPart
                            End If

                            CondPart &= " GetPlayerPartyLeader(" & GetPlayerPartyLeaderName() & ")" & ModifierName & " " & ValueStr(1)

                        ' This check and the two party-quest checks after it print the editor's
                        ' target text inside the call instead of a live value.
                        Case Condition_Action.CanNextPartyQuestStage

                            If ValueStr(1) = "Nothing" OrElse ValueStr(1) = "" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            If Condition(Index).Line(Line).VarType(1) <> Condition_VarType.GetBoolean Then
                                CondPart = "Syntaxis Error: The first var type need to be a Bool"
                                Return CondPart
                            End If

                            CondPart &= " CanNextPartyQuestStage(" & Target & ")" & ModifierName & " " & ValueStr(1)

                        ' Variable 1 must be a number here, whereas CanNextPartyQuestStage above
                        ' needs a Boolean.
                        Case Condition_Action.GetPartyQuestRandom

                            If ValueStr(1) = "Nothing" OrElse ValueStr(1) = "" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            If Condition(Index).Line(Line).VarType(1) <> Condition_VarType.GetNumber Then
                                CondPart = "Syntaxis Error: The first var type need to be a Integer"
                                Return CondPart
                            End If

                            CondPart &= " GetPartyQuestRandom(" & Target & ")" & ModifierName & " " & ValueStr(1)

                        Case Condition_Action.GetPartyQuestTrack

                            If ValueStr(1) = "Nothing" OrElse ValueStr(1) = "" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            If Condition(Index).Line(Line).VarType(1) <> Condition_VarType.GetNumber Then
                                CondPart = "Syntaxis Error: The first var type need to be a Integer"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" GetPartyQuestTrack({0}) {1} {2}", Target, ModifierName, ValueStr(1))

                        ' Prints the result of IsAlive for the local player next to the stored
                        ' value.
                        Case Condition_Action.GetPlayerGhost

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" GetPlayerGhost({0}) {1} {2}", Player(MyIndex).IsAlive(), ModifierName, ValueStr(1))

                        ' Variable 1 is an NPC number used as an index into Npc, and variable 2 is
                        ' printed as the compared value.
                        Case Condition_Action.GetMapNpcAlive

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            CondPart &= " GetMapNpcAlive(" & Npc(ValueStr(1)).name & ")" & ModifierName & " " & ValueStr(2)

                        ' Only variable 1 is checked and printed, with no modifier.
                        Case Condition_Action.GetScriptBoolean
                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" GetScriptBoolean({0})", ValueStr(1))

                        ' Both variables are printed as raw text inside the call, with no
                        ' modifier.
                        Case Condition_Action.GetServerVariable

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            CondPart &= String.Format(" GetServerVariable({0}, {1})", ValueStr(1), ValueStr(2))

                        ' The client's current language is printed next to the stored value.
                        Case Condition_Action.GetPlayerLanguage

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" GetPlayerLanguage({0}) {1} {2}", GetClientLanguage().ToString(), ModifierName, ValueStr(1))

                        ' Shows the card number and its name from Card, with no modifier.
                        Case Condition_Action.GetPlayerCard

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" GetPlayerCard(#{0} {1})", ValueStr(1), Card(ValueStr(1)).Name)

                        ' Variable 1 is printed as a member name after "GetPlayerTemp.", for
                        ' example "GetPlayerTemp.name() = 2".
                        Case Condition_Action.GetPlayerTemp

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            CondPart &= String.Format(" GetPlayerTemp.{0}() {1} {2}", ValueStr(1), ModifierName, ValueStr(2))

                        ' Unlike the older branches, this one tests the stored type for Nothing_
                        ' and requires numeric text through IsNumeric, and it reports
                        ' SYNTAX_ERROR.
                        Case Condition_Action.GetMapPlayers

                            For I = 1 To 2

                                If .VarType(I) = Condition_VarType.Nothing_ Then
                                    CondPart = SYNTAX_ERROR
                                    Return CondPart
                                ElseIf Not IsNumeric(ValueStr(I)) Then
                                    CondPart = SYNTAX_ERROR
                                    Return CondPart
                                End If

                            Next

                            ' The map value in variable 1 is also rejected whenever NotValid
                            ' returns True for it with 300.
                            If NotValid(ValueStr(1), 300) Then
                                CondPart = SYNTAX_ERROR
                                Return CondPart
                            End If

                            CondPart &= String.Format(" GetMapPlayers({0}) {1} {2}", ValueStr(1), ModifierName, ValueStr(2))

                        ' The label and the inventory that is counted are chosen by variable 1
                        ' (Normal or Cash), not by which of the two actions was picked. A variable
                        ' 1 matching neither case adds nothing before " Then".
                        Case Condition_Action.isFreeInvSlot, Condition_Action.isFreeCashInvSlot

                            For I = 1 To 2

                                If .VarType(I) = Condition_VarType.Nothing_ Then
                                    CondPart = SYNTAX_ERROR
                                    Return CondPart
                                ElseIf Not IsNumeric(ValueStr(I)) Then
                                    CondPart = SYNTAX_ERROR
                                    Return CondPart
                                End If

                            Next

                            Select Case ValueStr(1)

                                Case ConditionParam_Item.Normal

                                    ' Counts empty normal inventory slots 1 to 49, where
                                    ' GetInvItemNum returns 0. For example, 45 filled slots give
                                    ' ValNum 4.
                                    For I = 1 To 49
                                        If GetInvItemNum(I) = 0 Then ValNum += 1
                                    Next

                                    CondPart &= String.Format(" IsFreeInvSlot({0}) {1} {2}", ValNum, ModifierName, ValueStr(2))

                                Case ConditionParam_Item.Cash

                                    ' Counts cash inventory slots 1 to 400 whose item x is 0.
                                    For I = 1 To 400
                                        If GetCashInvItem(I).x = 0 Then ValNum += 1
                                    Next

                                    CondPart &= String.Format(" IsFreeCashInvSlot({0}) {1} {2}", ValNum, ModifierName, ValueStr(2))

                            End Select

                        ' The key item in variable 1 and the value in variable 2 must both be set.
                        ' Both the stored type and the "Nothing" marker are tested.
                        Case Condition_Action.KeyRequirement

                            For I = 1 To 2

                                If .VarType(I) = Condition_VarType.Nothing_ Then
                                    CondPart = SYNTAX_ERROR
                                    Return CondPart
                                ElseIf ValueStr(I) = "Nothing" Then
                                    CondPart = SYNTAX_ERROR
                                    Return CondPart
                                End If

                            Next

                            CondPart &= String.Format(" KeyRequirement({0}) {1} {2}", Item(ValueStr(1)).Name, ModifierName, ValueStr(2))

                    End Select

                    ' A valid condition always ends with " Then  " and the jump text, for example
                    ' " If GetPlayerMap(3)  = 5 Then  Next Line #6".
                    CondPart = CondPart & " Then  " & TextLine

                ' Actions follow the same choice and Else logic as conditions but have no And/Or
                ' linkage.
                Case ActionType.Action '2
                    If modGlobals.maxChoiceLine > 0 Then
                        If .IsChoice = True Then
                            ' Unlike conditions, this prefix starts with a space and is not
                            ' followed by a keyword. The counter is used up here in the same way.
                            CondPart = " Choice #" & maxChoiceLine
                            modGlobals.maxChoiceLine -= 1
                        End If
                    Else

                        If Condition(Index).Line(Line - 1).ElseCode Then _
                            CondPart = " Else"

                    End If

                    If modGlobals.maxChoiceLine <= 0 AndAlso CondPart = "" AndAlso Condition(Index).Line(Line - 1).ElseCode Then _
                            CondPart = " Else"

                    Select Case .ActionType

                        ' Only the message text in variable 1 is needed. It is printed after the
                        ' target.
                        Case Condition_Action.Msg
                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= " Msg(" & Target & ", " & ValueStr(1) & ")"

                        ' Variable 1 selects the vital shown through getVitalName, variable 2 is
                        ' the amount, and variable 3 being exactly "True" selects Give over Take.
                        Case Condition_Action.GiveVitals

                            For I = 1 To 3

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' The comparison is case-sensitive, so "true" in lower case shows as a
                            ' Take.
                            If ValueStr(3) = "True" Then
                                CondPart = CondPart & " Give " & getVitalName(ValueStr(1)) & "(" & Target &
                                           "," & ValueStr(2) & ")"
                            Else
                                CondPart = CondPart & " Take " & getVitalName(ValueStr(1)) & "(" & Target &
                                           "," & ValueStr(2) & ")"
                            End If

                        ' Variable 1 is the item and variable 2 the amount. The sign of variable 3
                        ' chooses between AddItem and DelItem.
                        Case Condition_Action.Give_Del_Item

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' The stored type of variable 2 decides the amount format. Any other
                            ' type adds nothing to the preview.
                            Select Case .VarType(2)

                                ' A plain number is shown as a fixed amount.
                                Case Condition_VarType.GetNumber

                                    ' Variable 3 is not among the variables checked above.
                                    ' Int(ValueStr(3)) above 0 means add, and 0 or less means
                                    ' delete.
                                    If Int(ValueStr(3)) > 0 Then
                                        CondPart &= String.Format(" AddItem({0}, {1}, {2})", Target, Item(ValueStr(1)).Name, ValueStr(2))
                                    Else
                                        CondPart &= String.Format(" DelItem({0}, {1}, {2})", Target, Item(ValueStr(1)).Name, ValueStr(2))
                                    End If

                                ' A vector is shown as an amount range "x To y".
                                Case Condition_VarType.GetVector

                                    Dim VectorXY = StringToVectorXY(ValueStr(2))

                                    If Int(ValueStr(3)) > 0 Then
                                        CondPart &= String.Format(" AddItem({0}, {1}, {2} To {3})", Target, Item(ValueStr(1)).Name, VectorXY.x, VectorXY.y)
                                    Else
                                        CondPart &= String.Format(" DelItem({0}, {1}, {2} To {3})", Target, Item(ValueStr(1)).Name, VectorXY.x, VectorXY.y)
                                    End If

                            End Select

                        ' Variable 2 above 0 shows AddSkill and anything else shows DelSkill, with
                        ' the spell name taken from Spell.
                        Case Condition_Action.Give_Del_Skill

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If Int(ValueStr(2)) > 0 Then
                                CondPart &= String.Format(" AddSkill({0}, {1})", Target, Spell(ValueStr(1)).Name)
                            Else
                                CondPart &= String.Format(" DelSkill({0}, {1})", Target, Spell(ValueStr(1)).Name)
                            End If

                        ' Shop numbers may not exceed 255, and variable 2 above 0 shows OpenShop,
                        ' otherwise CloseShop.
                        Case Condition_Action.OpenShop

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" OrElse ValueStr(I) = "" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' Val reads only the leading numeric part of the text and gives 0 when
                            ' there is none, so unlike the implicit conversions elsewhere,
                            ' non-numeric text passes this limit.
                            If Val(ValueStr(1)) > 255 Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            If Int(ValueStr(2)) > 0 Then
                                CondPart &= String.Format(" OpenShop({0}, {1})", Target, Shop(ValueStr(1)).Name)
                            Else
                                CondPart &= String.Format(" CloseShop({0}, {1})", Target, Shop(ValueStr(1)).Name)
                            End If

                        ' Needs the sound in variable 1 and the X and Y in variables 2 and 3, all
                        ' printed as they are.
                        Case Condition_Action.PlaySound

                            For I = 1 To 3

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            CondPart &= String.Format(" PlaySound({0}, {1}, X:{2}, Y:{3})", Target, ValueStr(1), ValueStr(2), ValueStr(3))

                        ' Variable 1 is printed as a duration with an "ms" suffix.
                        Case Condition_Action.SetTimer

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" SetTimer({0}, {1}ms)", Target, ValueStr(1))

                        ' Variable 3 works as a selector like in the condition check. 0 shows a
                        ' permanent variable named through ConditionVars, and any other value
                        ' shows a temporary variable by number.
                        Case Condition_Action.SetVariable

                            For I = 1 To 3

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If ValueStr(3) = 0 Then
                                CondPart &= String.Format(" SetPermaVariable({0}, {1}, {2})", Target, ConditionVars(ValueStr(1)), ValueStr(2))
                            Else
                                CondPart &= String.Format(" SetTempVariable({0}, {1}, {2})", Target, ValueStr(1), ValueStr(2))
                            End If

                        ' Variable 1 is the map, and variable 2 must hold a vector containing ";"
                        ' before it is parsed into X and Y.
                        Case Condition_Action.PlayerWarp

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' The ";" test comes before StringToVectorXY, so text without a
                            ' separator is reported as an error and is not parsed.
                            If Not ValueStr(2).Contains(";") Then
                                CondPart = "Syntaxis Error: A VectorXY require a ';' at middle of both numbers"
                                Return CondPart
                            End If

                            Dim Pos = StringToVectorXY(ValueStr(2))

                            CondPart &= " PlayerWarp(" & Target & ", " & ValueStr(1) & ", X[" & Pos.x & "] Y[" & Pos.y & "])"

                        ' Quest numbers must be 1 to 255, and variable 2 above 0 shows AddQuest,
                        ' otherwise DelQuest.
                        Case Condition_Action.Give_TakeQuest

                            For I = 1 To 2

                                If ValueStr(I) = "" OrElse ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            ' OrElse stops at the first failing bound. Because empty text was
                            ' rejected above, the numeric conversion only sees set values.
                            If ValueStr(1) > 255 OrElse ValueStr(1) <= 0 Then
                                CondPart = "Syntaxis Error: You're reach the quest limit."
                                Return CondPart
                            End If

                            If ValueStr(2) > 0 Then
                                CondPart &= " AddQuest(" & Target & ", " & Quest(ValueStr(1)).Name & ")"
                            Else
                                CondPart &= " DelQuest(" & Target & ", " & Quest(ValueStr(1)).Name & ")"
                            End If

                        ' Variable 1 names another condition, so its range 1 to 500 matches the
                        ' Index guard at the top.
                        Case Condition_Action.SetConditionSprite

                            For I = 1 To 3

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If ValueStr(1) > 500 OrElse ValueStr(1) <= 0 Then
                                CondPart = "Syntaxis Error: First var reach the max condition."
                                Return CondPart
                            End If

                            CondPart &= " SetConditionSprite(" & Condition(ValueStr(1)).Name & ", " &
                                        ValueStr(2) & ", " & ValueStr(3) & ")"

                        ' Only the bubble text in variable 1 is needed.
                        Case Condition_Action.ShowBubble

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= " ShowBubble(" & ValueStr(1) & ")"

                        ' Recipe numbers must be 1 to 255, and variable 2 above 0 shows AddRecipe,
                        ' otherwise DelRecipe.
                        Case Condition_Action.GiveRecipe

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If ValueStr(1) > 255 OrElse ValueStr(1) <= 0 Then
                                CondPart = "Syntaxis Error: You're reach the crafting limit."
                                Return CondPart
                            End If

                            If ValueStr(2) > 0 Then
                                CondPart &= " AddRecipe(" & Target & ", " & Crafting(ValueStr(1)).Name & ")"
                            Else
                                CondPart &= " DelRecipe(" & Target & ", " & Crafting(ValueStr(1)).Name & ")"
                            End If

                        ' Variable 1 is the animation. A position in variable 2 is optional, and
                        ' without it the call closes right after the name.
                        Case Condition_Action.ShowAnimation

                            If ValueStr(1) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            ' This holds the default ending of the call. It is replaced with ",
                            ' X[..] Y[..])" only when a position is stored.
                            Dim animatePosVar As String = ")"

                            ' The position is tested by its stored type, so a set type whose text
                            ' has no ";" is an error, not a missing position.
                            If Not .VarType(2) = Condition_VarType.Nothing_ Then

                                If Not ValueStr(2).Contains(";") Then
                                    CondPart = "Syntaxis Error: A VectorXY require a ';' at middle of both numbers"
                                    Return CondPart
                                End If

                                animatePosVar = ", X[" & StringToVectorXY(ValueStr(2)).x & "] Y[" & StringToVectorXY(ValueStr(2)).y & "])"

                            End If

                            CondPart &= " ShowAnimation(" & Target & ", " & Animation(ValueStr(1)).Name & animatePosVar

                        ' Puzzle numbers must be 1 to 50. The preview shows the name from
                        ' AdminInfo.Puzzle.
                        Case Condition_Action.ResetPuzzle

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            ElseIf ValueStr(I) <= 0 OrElse ValueStr(I) > 50 Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= " ResetPuzzle(" & AdminInfo.Puzzle(ValueStr(I)) & ")"

                        ' The NPC number in variable 1 must be set, must have the type value 1,
                        ' and must be 1 to 500. Variable 2 gives an optional spawn position, and
                        ' variable 3 is printed as it is.
                        Case Condition_Action.SpawnMob

                            If ValueStr(1) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            ElseIf Not .VarType(1) = 1 Then
                                CondPart = " Syntax Error"
                                Return CondPart
                            ElseIf ValueStr(1) <= 0 OrElse ValueStr(1) > 500 Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            ' Int truncates the number before it is used as the Npc index.
                            Dim NpcNum = Int(ValueStr(1))

                            ' The position stays (0,0) unless variable 2 has a type.
                            Dim mobPos As New Vector2(0, 0)

                            If .VarType(2) > 0 Then mobPos = StringToVectorXY(ValueStr(2))

                            ' The position is printed only when variable 2 is a vector. Any other
                            ' type, including the ones that set mobPos above, shows "Random".
                            CondPart &= String.Format(" SpawnMob({0}, {1}, {2})", Npc(NpcNum).name,
                                            IIf(.VarType(2) = Condition_VarType.GetVector, String.Format("X:{0}, Y:{1}", mobPos.x, mobPos.y), "Random"),
                                            .Var(3))

                        ' Variable 1 is a direction code, and only 0 to 3 are accepted.
                        Case Condition_Action.Slide

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            Dim Dir As String

                            ' The text is compared with the numeric cases, so "2" gives Left and
                            ' "4" falls to the error.
                            Select Case ValueStr(I)

                                Case 0 : Dir = "Up"
                                Case 1 : Dir = "Down"
                                Case 2 : Dir = "Left"
                                Case 3 : Dir = "Right"
                                Case Else
                                    CondPart = "Syntaxis Error: Bad direction"
                                    Return CondPart

                            End Select

                            CondPart &= String.Format(" Slide({0})", Dir)

                        ' Only the party quest value in variable 1 is needed and printed.
                        Case Condition_Action.Join_PQ

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" JoinPQ({0})", ValueStr(I))

                        ' This works the same way as PlayerWarp but prints the fixed word Party
                        ' instead of the target.
                        Case Condition_Action.Party_Quest_Warp

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If Not ValueStr(2).Contains(";") Then
                                CondPart = "Syntaxis Error: A VectorXY require a ';' at middle of both numbers"
                                Return CondPart
                            End If

                            Dim Pos = StringToVectorXY(ValueStr(2))

                            CondPart &= " PartyQuestWarp(Party, " & ValueStr(1) & ", X[" & Pos.x & "] Y[" & Pos.y & "])"
                        ' The stage in variable 1 must be 1 to 10.
                        Case Condition_Action.NextPQStage

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            ElseIf ValueStr(I) <= 0 OrElse ValueStr(I) > 10 Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= " NextStagePQ(" & Target & ", " & ValueStr(1) & ")"
                        ' This works the same way as PlayerWarp but prints the fixed word Leader
                        ' instead of the target.
                        Case Condition_Action.Leader_Warp

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If Not ValueStr(2).Contains(";") Then
                                CondPart = "Syntaxis Error: A VectorXY require a ';' at middle of both numbers"
                                Return CondPart
                            End If

                            Dim Pos = StringToVectorXY(ValueStr(2))

                            CondPart &= " LeaderWarp(Leader, " & ValueStr(1) & ", X[" & Pos.x & "] Y[" & Pos.y & "])"

                        ' Variable 1 is a text index (1 to 255) into Language(0).Text, and
                        ' variable 2 is a UI picture number that may not exceed the loaded UI
                        ' graphics count.
                        Case Condition_Action.TutorialMsg

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Or ValueStr(I) = "" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If ValueStr(1) <= 0 OrElse ValueStr(1) > 255 Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            ' The upper bound comes from GraphicFiles(MyTexture.UI).Max at run
                            ' time, so the valid range depends on which UI files are loaded.
                            If ValueStr(2) <= 0 OrElse ValueStr(2) > GraphicFiles(MyTexture.UI).Max Then
                                CondPart = "Syntaxis Error: You passed the GraphicFiles(MyTexture.UI).Max limit"
                                Return CondPart
                            End If

                            ' The picture number is printed before the message, the reverse of the
                            ' variable order.
                            CondPart &= String.Format(" ShowTutorial({0}, {1}, {2})", Target, ValueStr(2), Language(0).Text(ValueStr(1)).Message)

                        ' Element numbers must be 1 to 4. Variable 2 being exactly "True" shows
                        ' AddElement, otherwise DelElement.
                        Case Condition_Action.AddElement

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = "Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If ValueStr(1) > 4 OrElse ValueStr(1) <= 0 Then
                                CondPart = "Syntaxis Error: You're reach the elements limit."
                                Return CondPart
                            End If

                            If ValueStr(2) = "True" Then
                                CondPart &= String.Format(" AddElement({0}, {1})", Target, Element(ValueStr(1)).Name)
                            Else
                                CondPart &= String.Format(" DelElement({0}, {1})", Target, Element(ValueStr(1)).Name)
                            End If

                        ' Both variables are vectors that must contain ";". Each vector's x is
                        ' printed as an item number and its y as a count, giving "x<count> <item
                        ' name>" for the given item and then the received one.
                        Case Condition_Action.ExchangeItem

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If Not ValueStr(1).Contains(";") Then
                                CondPart = "Syntaxis Error: A VectorXY require a ';' at middle of both numbers"
                                Return CondPart
                            ElseIf Not ValueStr(2).Contains(";") Then
                                CondPart = "Syntaxis Error: A VectorXY require a ';' at middle of both numbers"
                                Return CondPart
                            End If

                            ' The ";" checks above come first, so both vectors are parsed only
                            ' when both have a separator.
                            Dim deVec = StringToVectorXY(ValueStr(1))
                            Dim aVec = StringToVectorXY(ValueStr(2))
                            CondPart &= String.Format(" ExchangeItem({0}, x{1} {2}, x{3} {4})", Target, deVec.y, Item(deVec.x).Name, aVec.y, Item(aVec.x).Name)

                        ' Only variable 1 is checked. Variable 2 is printed as it is, even when
                        ' unset.
                        Case Condition_Action.ShowDialogue

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" ShowDialogue({0}, {1}, {2})", Target, ValueStr(I), ValueStr(2))

                        ' Both the name and the value are required and printed as they are.
                        Case Condition_Action.SetGlobalVar

                            For I = 1 To 2

                                If ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            CondPart &= " SetGlobalVar(" & ValueStr(1) & ", " & ValueStr(2) & ")"

                        ' Variable 1 being exactly "True" shows OpenBank, and any other set value
                        ' shows CloseBank.
                        Case Condition_Action.OpenBank

                            I = 1

                            If ValueStr(I) = "Nothing" Then
                                CondPart = "Syntaxis Error"
                                Return CondPart
                            End If

                            If ValueStr(I) = "True" Then
                                CondPart &= " OpenBank(" & Target & ")"
                            Else
                                CondPart &= " CloseBank(" & Target & ")"
                            End If

                        Case Condition_Action.CheckQuest
                            ' No need for variables.
                            CondPart &= " CheckQuest"

                        ' Only the background number in variable 1 is needed.
                        Case Condition_Action.ChangeBackground

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= " Open Background Number " & ValueStr(1)

                        ' Variable 1 is used both as the printed number and as the GUIWindow index
                        ' for the name.
                        Case Condition_Action.OpenInterface

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format(" OpenInterface({0} {1})", ValueStr(1), GUIWindow(ValueStr(1)).Name)

                        ' Variable 1 is a time in seconds, and variable 2 chooses between the
                        ' Festival timer (0) and the BossArena timer (1).
                        Case Condition_Action.FestivalBoss

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            ElseIf ValueStr(2) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            ' A variable 2 other than 0 or 1 passes validation but adds no text,
                            ' so only " : " and the jump text remain.
                            Select Case ValueStr(2)

                                Case 0
                                    CondPart &= String.Format("Set Festival Time to {0}s", ValueStr(1))

                                Case 1
                                    CondPart &= String.Format("Set BossArena Time to {0}s", ValueStr(1))

                            End Select

                        ' Variable 2 being exactly "True" shows Add and anything else shows Del,
                        ' followed by the card number and name.
                        Case Condition_Action.GiveCard

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format("{0} #{1} {2}", IIf(ValueStr(2) = "True", "Add", "Del"), ValueStr(1),
                                                              Card(ValueStr(1)).Name)

                        ' The skill number is used for both the printed number and the Spell
                        ' lookup.
                        Case Condition_Action.MasterSkill

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format("Master Skill #{0} {1}", ValueStr(1), Spell(ValueStr(1)).Name)

                        Case Condition_Action.GiveRandomItem

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format("GiveRandomItem({0})", ValueStr(1))

                        ' Both variables must be set, and variable 1 must equal TimerType.MoleHP.
                        ' Any other timer type is reported as an error.
                        Case Condition_Action.MoleHP

                            If ValueStr(1) = "Nothing" OrElse ValueStr(2) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            Select Case ValueStr(1)

                                Case TimerType.MoleHP
                                    CondPart &= String.Format("SetPlayerMoleHP({0})", ValueStr(2))
                                Case Else
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                            End Select

                        ' The pin in variable 1 is checked for both empty text and the marker. The
                        ' pin's Item is passed to GetItemName for the printed name.
                        Case Condition_Action.GivePin

                            If String.IsNullOrEmpty(ValueStr(1)) Or ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format("GivePin({0} Pin)", GetItemName(Pins(ValueStr(1)).Item, 0))

                        ' All three variables must be set. Variable 3 being exactly "True" shows
                        ' GiveAchievement, otherwise DelAchievement.
                        Case Condition_Action.GiveAchievement

                            For I = 1 To 3

                                If String.IsNullOrEmpty(ValueStr(I)) Or ValueStr(I) = "Nothing" Then
                                    CondPart = " Syntaxis Error"
                                    Return CondPart
                                End If

                            Next

                            If ValueStr(3) = "True" Then
                                CondPart &= String.Format("GiveAchievement({0}, {1})", Awards(ValueStr(1)).Name, ValueStr(2))
                            Else
                                CondPart &= String.Format("DelAchievement({0}, {1})", Awards(ValueStr(1)).Name, ValueStr(2))
                            End If

                        ' StartTimer, EndTimer and SetPlayerTemp check only variable 1, and print
                        ' variable 2 as it is.
                        Case Condition_Action.StartTimer

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format("StartTimer({0}, {1})", ValueStr(1), ValueStr(2))

                        Case Condition_Action.EndTimer

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format("EndTimer({0}, {1})", ValueStr(1), ValueStr(2))

                        Case Condition_Action.SetPlayerTemp

                            If ValueStr(1) = "Nothing" Then
                                CondPart = " Syntaxis Error"
                                Return CondPart
                            End If

                            CondPart &= String.Format("SetPlayerTemp({0}, {1})", ValueStr(1), ValueStr(2))

                    End Select

                    ' Actions end with " : " and the jump text, for example " Msg(target, hello) :
                    ' End Code".
                    CondPart = (CondPart & " : ") + TextLine

                ' Repeat lines are not validated and get no jump text. A previous Else line turns
                ' the prefix into " Else Repeat(".
                Case ActionType.Repeat

                    If Condition(Index).Line(Line - 1).ElseCode Then
                        CondPart = " Else Repeat("
                    Else
                        CondPart = " Repeat("
                    End If

                    CondPart = CondPart & ValueStr(1) & ")"

                ' A Choice line opens a group of choice-flagged lines and sets the counter that
                ' the condition and action branches above count down.
                Case ActionType.Choice

                    If Condition(Index).Line(Line - 1).ElseCode Then
                        CondPart = " Else Choices("
                    Else
                        CondPart = " Choices("
                    End If

                    For I = 1 To 5

                        If ValueStr(I) = "Nothing" Then
                            Continue For
                        End If

                    Next

                    ' The first variable must be a vector, and any other type ends the preview
                    ' with an error.
                    If .VarType(1) <> Condition_VarType.GetVector Then
                        CondPart = " Syntaxis Error: The first var need to be a Vector!"
                        Return CondPart
                    End If

                    ' In this kind of line, .ActionType holds the number of following
                    ' choice-flagged lines. For example, a value of 2 makes the next two such
                    ' lines show "Choice #2" and "Choice #1".
                    modGlobals.maxChoiceLine = .ActionType
                    ' The first argument is always shown as 0, whatever the stored vector holds.
                    CondPart &= "0"

                    ' A non-empty string in variable 2 is added as the second argument.
                    If .VarType(2) = Condition_VarType.GetString AndAlso .Var(2) <> "" Then CondPart &= ", " & .Var(2)

                    CondPart &= ")"

                ' Continue is only allowed directly after a line with its Else flag set.
                Case ActionType.[Continue]

                    If Condition(Index).Line(Line - 1).ElseCode Then
                        CondPart = " Else Continue"

                        ' A positive NextLine names the target line. Otherwise the preview says it
                        ' continues to the next line.
                        If .NextLine > 0 Then
                            CondPart &= " To Line #" & .NextLine & ":"
                        Else
                            CondPart &= " To Next Line:"
                        End If

                    Else
                        CondPart = " Syntaxis Error: You only able to put 'Continue' in a Else"
                    End If

                ' Tags are notes attached to the script: comments, requirements and restrictions.
                ' They cannot follow an Else line.
                Case ActionType.Tag

                    If Condition(Index).Line(Line - 1).ElseCode Then
                        CondPart = "Syntaxis Error: Cannot use a Else on a Tag."
                    Else
                        ' This message does not return, so the tag text below is still appended
                        ' after it.
                        If ValueStr(1) = "" Then CondPart = "Syntasix Error: Your tag needs a message."

                        ' .ActionType selects the bracket style: "[# #]" for a comment, "[+ +]"
                        ' for a requirement and "[- -]" for a restriction. Any other value adds
                        ' nothing.
                        Select Case .ActionType

                            Case Condition_Action.Comment
                                CondPart &= " Comment Added [# " & ValueStr(1) & " #]"

                            Case Condition_Action.Requirement
                                CondPart &= " Requirement Added [+ " & ValueStr(1) & " +]"

                            Case Condition_Action.Restriction
                                CondPart &= " Restrinction Added [- " & ValueStr(1) & " -]"

                        End Select
                    End If
            End Select

            ' This runs for every kind of line that reaches this point and replaces any text built
            ' so far, including error messages that did not return early.
            If .EndCode = True AndAlso .NextLine > 0 Then
                CondPart = " Syntaxis Error: Both properties are active, End Code and Next Line."
            End If

            ' The caller receives the preview or error text. The counter in
            ' modGlobals.maxChoiceLine may have been changed as a side effect.
            Return (CondPart)
        End With

    End Function


End Module

' Serializes inventory slots, resources and conditions through CheckPacket. Each routine passes
' every field of its record in a fixed order with the same SendPacket flag, so that routine
' defines the record's layout for both directions. The module also gates and opens the content
' guide and minigame editors. OpenEditor checks staff access, fills the form's combo boxes, shows
' the form and then calls fillEditor, which copies the selected record into the controls.
' AddItemToComboBox fills game-data combo boxes with a placeholder at index 0 and entry n at index
' n, which lets fillEditor assign stored IDs straight to SelectedIndex.
Partial Module modGameEditors


#Region "Data Handlers"

    ''' <summary>
    ''' Handles one inventory slot; which fields follow the ID depends on the ID itself and on the
    ''' item's Upgradable setting, so both ends must hold the same Item table or every later value
    ''' in the buffer shifts.
    ''' </summary>
    Public Sub PlayerInvData(ByRef buffer As ByteBuffer, ByRef inventoryData As clsItem.InventorySlot, Optional ByVal SendPacket As Boolean = False)
        Try
            CheckPacket(buffer, inventoryData.ID, SendPacket)
            ' An ID of 0 marks an empty slot: nothing else is carried, and the slot is cleared so
            ' no stale value or upgrades remain in it.
            If inventoryData.ID > 0 Then
                CheckPacket(buffer, inventoryData.Value, SendPacket)
                CheckPacket(buffer, inventoryData.Enhancement.Count, SendPacket)
                If Item(inventoryData.ID).Int(modEnumerations.ItemInt.Upgradable) > 0 = True Then
                    ' ReDim Upgrade(5) gives six elements, indexes 0 to 5, matching the loop
                    ' below; an array that already exists is kept as it is.
                    If IsNothing(inventoryData.Enhancement.Upgrade) = True Then ReDim inventoryData.Enhancement.Upgrade(5)

                    For i = 0 To 5
                        CheckPacket(buffer, inventoryData.Enhancement.Upgrade(i), SendPacket)
                    Next
                End If
            Else
                inventoryData.Clear()
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the resource at Num; the fixed-size loops carry a constant count of 11 rewards and 5
    ''' integers, so the Reward.All and Int arrays must reach those indexes.
    ''' </summary>
    Public Sub ResourceData(ByRef Buffer As ByteBuffer, ByVal Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Try
            With Resource(Num)
                ' Nothing strings are replaced with empty strings before they reach CheckPacket,
                ' so a resource that was never edited still yields a string in each text slot.
                If .ESName = Nothing Then .ESName = ""
                If .Name = Nothing Then .Name = ""
                If .SuccessMessage = Nothing Then .SuccessMessage = ""
                CheckPacket(Buffer, .Name, SendPacket)
                CheckPacket(Buffer, .Animation, SendPacket)
                CheckPacket(Buffer, .ESName, SendPacket)
                CheckPacket(Buffer, .SuccessMessage, SendPacket)
                CheckPacket(Buffer, .ExhaustedImage, SendPacket)
                CheckPacket(Buffer, .Health, SendPacket)
                CheckPacket(Buffer, .Reward.Active, SendPacket)
                ' Each reward entry contributes three values in the order ID, Value, Chance, which
                ' makes 33 values for indexes 0 to 10.
                For i = 0 To 10
                    CheckPacket(Buffer, .Reward.All(i).ID, SendPacket)
                    CheckPacket(Buffer, .Reward.All(i).Value, SendPacket)
                    CheckPacket(Buffer, .Reward.All(i).Chance, SendPacket)
                Next
                CheckPacket(Buffer, .ResourceImage, SendPacket)
                CheckPacket(Buffer, .ResourceType, SendPacket)
                CheckPacket(Buffer, .RespawnTime, SendPacket)
                CheckPacket(Buffer, .toolType, SendPacket)
                CheckPacket(Buffer, .toolRequired, SendPacket)
                CheckPacket(Buffer, .Walkthrough, SendPacket)
                CheckPacket(Buffer, .NormalAnim, SendPacket)
                CheckPacket(Buffer, .NormalRandom, SendPacket)

                For i = 0 To 4
                    CheckPacket(Buffer, .Int(i), SendPacket)
                Next
            End With


        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the condition at Num; unlike the fixed loops above, the number of lines varies and
    ''' comes from MaxLines, which is therefore handled before any line.
    ''' </summary>
    Public Sub ConditionData(ByRef Buffer As ByteBuffer, ByVal Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Try
            With Condition(Num)
                If .Name = Nothing Then .Name = ""
                If .MeetReq = Nothing Then .MeetReq = ""
                ' Empty frame and offset vectors are set to (0, 0) so CheckPacket always receives
                ' a vector.
                If IsNothing(.Sprite.MyFrame) = True Then .Sprite.MyFrame = New Vector2(0, 0)
                If IsNothing(.Sprite.Offset) = True Then .Sprite.Offset = New Vector2(0, 0)

                CheckPacket(Buffer, .Name, SendPacket)
                CheckPacket(Buffer, .Sprite.Pic, SendPacket)
                CheckPacket(Buffer, .Sprite.Type, SendPacket)
                CheckPacket(Buffer, .Sprite.Mask, SendPacket)
                CheckPacket(Buffer, .Sprite.MyFrame, SendPacket)
                CheckPacket(Buffer, .Sprite.Offset, SendPacket)
                CheckPacket(Buffer, .Sprite.Width, SendPacket)
                CheckPacket(Buffer, .Sprite.Height, SendPacket)
                CheckPacket(Buffer, .ShowName, SendPacket)
                CheckPacket(Buffer, .OnJoin, SendPacket)
                CheckPacket(Buffer, .MaxLines, SendPacket)
                CheckPacket(Buffer, .Npc, SendPacket)

                If .MaxLines > 0 Then
                    For i = 1 To .MaxLines
                        CheckPacket(Buffer, .Line(i).Void, SendPacket)
                        CheckPacket(Buffer, .Line(i).NextLine, SendPacket)
                        CheckPacket(Buffer, .Line(i).ActionType, SendPacket)
                        CheckPacket(Buffer, .Line(i).EndCode, SendPacket)
                        CheckPacket(Buffer, .Line(i).OrCode, SendPacket)
                        CheckPacket(Buffer, .Line(i).AndCode, SendPacket)
                        CheckPacket(Buffer, .Line(i).ElseCode, SendPacket)
                        CheckPacket(Buffer, .Line(i).IsChoice, SendPacket)
                        CheckPacket(Buffer, .Line(i).Modifier, SendPacket)
                        CheckPacket(Buffer, .Line(i).ToEntity, SendPacket)

                        For v = 1 To 5
                            ' VarType is handled first because it decides whether a Var value
                            ' follows: type 0 carries nothing, types 1 and 3 carry a string, and
                            ' types 2 and 4 carry nothing further.
                            CheckPacket(Buffer, .Line(i).VarType(v), SendPacket)
                            If .Line(i).VarType(v) = 0 Then Continue For

                            Select Case .Line(i).VarType(v)
                                Case 1, 3
                                    ' When SendPacket is False the Var is blanked first, so it
                                    ' ends up holding only what CheckPacket puts into it rather
                                    ' than an older value.
                                    If SendPacket = False Then .Line(i).Var(v) = ""
                                    CheckPacket(Buffer, .Line(i).Var(v), SendPacket)
                                Case 2, 4

                                Case 0

                            End Select
                        Next
                    Next
                End If

                CheckPacket(Buffer, .MeetReq, SendPacket)
                CheckPacket(Buffer, .Faceset, SendPacket)
                CheckPacket(Buffer, .Switch, SendPacket)

                ' Only Bool(0) is handled.
                For i = 0 To 0
                    CheckPacket(Buffer, .Bool(i), SendPacket)
                Next

            End With

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns False for access level 4 or above, the same threshold OpenEditor checks.
    ''' </summary>
    Public Function NotAdmin() As Boolean
        If GetPlayerAccess(MyIndex) >= 4 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Builds the label shown for a quest in the editor: an active quest with a nonzero type gets
    ''' its QuestType name in brackets, an active quest with type 0 gets an empty string, and any
    ''' inactive quest gets [Inactive].
    ''' </summary>
    Public Function GetQuestEditorName(ByVal questIndex As Integer) As String
        If Quest(questIndex).Status = True Then
            If Quest(questIndex).Type > 0 Then
                Return "[" & GetEnumName(Quest(questIndex).Type, GetType(QuestType)) & "]"
            End If

            Return ""
        End If

        Return "[Inactive]"
    End Function

    ''' <summary>
    ''' Below access level 4 the request is refused with a chat message; otherwise the chosen
    ''' editor's lists are filled, the form is shown and its first record is loaded.
    ''' </summary>
    Public Sub OpenEditor(ByVal editorIndex As EditorEnum)
        If GetPlayerAccess(MyIndex) < 4 Then
            AddText("You need to be a high enough staff member to do this!", dfColor)
            Exit Sub
        End If

        Select Case editorIndex
            Case EditorEnum.skill

            Case EditorEnum.contentguide
                With frmEditor_ContentGuide

                    ' The index list holds the 7 guides (0 to 6); the category and reward lists
                    ' below hold 9 and 16 slots, and their labels come from guide 0 and its first
                    ' category.
                    .cmbIndex.Items.Clear()
                    For i = 0 To 6
                        .cmbIndex.Items.Add($"{i}: {ContentGuide(i).Name}")
                    Next
                    .cmbCategoryIndex.Items.Clear()
                    For i = 0 To 8
                        .cmbCategoryIndex.Items.Add($"{i}: {ContentGuide(0).Category(i).Name}")
                    Next
                    .cmbItemRewardIndex.Items.Clear()
                    For i = 0 To 15
                        .cmbItemRewardIndex.Items.Add($"{i}: {ContentGuide(0).Category(0).Reward(i)}")
                    Next
                    FillComboBox(.cmbItemReward, Item)
                    FillComboBox(.cmbNpc, Npc)
                    ' The form is shown before the selections are set because fillEditor returns
                    ' at once while the content guide form is hidden.
                    .Show()
                    .cmbIndex.SelectedIndex = 0
                    .cmbCategoryIndex.SelectedIndex = 0
                    .cmbItemRewardIndex.SelectedIndex = 0
                    ' Passing False keeps this initial load from marking the entry as changed.
                    fillEditor(EditorEnum.contentguide, False)
                End With

            Case EditorEnum.minigame
                With frmEditor_Minigame

                    .cmbMinigameType.Items.Clear()
                    For i = 0 To 2
                        ' Three minigame types, each labelled with its index and its upper-cased
                        ' _MinigameType name.
                        .cmbMinigameType.Items.Add($"{(i)}: {GetNewEnumName(Of _MinigameType)(i).ToUpper()}")
                    Next
                    .cmbMinigame.Items.Clear()
                    For i = 0 To 4
                        .cmbMinigame.Items.Add($"#{(i)}")
                    Next
                    .cmbCategory.Items.Clear()
                    ' The category choices mirror the seven content guide names, so a minigame's
                    ' category is an index into ContentGuide.
                    For i = 0 To 6
                        .cmbCategory.Items.Add($"{i}: {ContentGuide(i).Name}")
                    Next
                    .cmbSubCategory.Items.Clear()
                    For i = 0 To 8
                        .cmbSubCategory.Items.Add($"{i}")
                    Next
                    .Show()
                    .cmbMinigameType.SelectedIndex = 0
                    .cmbMinigame.SelectedIndex = 0
                    fillEditor(EditorEnum.minigame, False)
                End With

        End Select
    End Sub

    ''' <summary>
    ''' Copies the record picked by the editor's combo boxes into its controls and, unless
    ''' editorChanged is False, flags EditorData's current entry as changed.
    ''' </summary>
    Public Sub fillEditor(ByVal editorIndex As EditorEnum, Optional ByVal editorChanged As Boolean = True)
        Try
            Select Case editorIndex
                Case EditorEnum.contentguide
                    If frmEditor_ContentGuide.Visible = False Then Exit Sub
                    ' These bounds match the 7, 9 and 16 entries OpenEditor adds; an unset combo
                    ' (-1) ends the call without touching the form.
                    If frmEditor_ContentGuide.cmbIndex.SelectedIndex < 0 Or frmEditor_ContentGuide.cmbIndex.SelectedIndex > 6 Then Exit Sub
                    If frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex < 0 Or frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex > 8 Then Exit Sub
                    If frmEditor_ContentGuide.cmbItemRewardIndex.SelectedIndex < 0 Or frmEditor_ContentGuide.cmbItemRewardIndex.SelectedIndex > 15 Then Exit Sub

                    With ContentGuide(frmEditor_ContentGuide.cmbIndex.SelectedIndex)
                        frmEditor_ContentGuide.txtName.Text = .Name
                        frmEditor_ContentGuide.txtCategory.Text = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).Name
                        frmEditor_ContentGuide.numImage.Value = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).Image
                        frmEditor_ContentGuide.txtDesc.Text = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).Desc
                        frmEditor_ContentGuide.numLevelRequirement.Value = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).level
                        frmEditor_ContentGuide.numMaxLevelReq.Value = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).maxlevel
                        frmEditor_ContentGuide.numFaceset.Value = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).faceset
                        ' Stored NPC and item IDs are used directly as combo indexes; this works
                        ' because AddItemToComboBox puts the placeholder at 0 and ID n at index n,
                        ' so NPC 3 selects the entry "3: " plus its name.
                        frmEditor_ContentGuide.cmbNpc.SelectedIndex = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).npc
                        frmEditor_ContentGuide.numMap.Value = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).Map
                        frmEditor_ContentGuide.numMapPosX.Value = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).MapPosition.X
                        frmEditor_ContentGuide.numMapPosY.Value = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).MapPosition.Y
                        frmEditor_ContentGuide.cmbItemReward.SelectedIndex = .Category(frmEditor_ContentGuide.cmbCategoryIndex.SelectedIndex).Reward(frmEditor_ContentGuide.cmbItemRewardIndex.SelectedIndex)
                    End With

                Case EditorEnum.minigame
                    With frmEditor_Minigame
                        ' The minigame branch has no visibility or range check; the stored
                        ' category and subcategory become SelectedIndex values directly.
                        .cmbCategory.SelectedIndex = MinigameList(.cmbMinigameType.SelectedIndex).slot(.cmbMinigame.SelectedIndex).category
                        .cmbSubCategory.SelectedIndex = MinigameList(.cmbMinigameType.SelectedIndex).slot(.cmbMinigame.SelectedIndex).subcategory
                    End With

            End Select

            ' The flag goes into the slot at EditorData(editorIndex).Index, not into the slot of
            ' the combo selection.
            If editorChanged Then EditorData(editorIndex).Changed(EditorData(editorIndex).Index) = True
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
#Region "ComboBox Fills"

    ''' <summary>
    ''' Wraps a single box in a one-element array so both overloads share AddItemToComboBox.
    ''' </summary>
    Public Sub FillComboBox(ByRef cbBox As Windows.Forms.ComboBox, ByVal cbData As Object)
        AddItemToComboBox(New Windows.Forms.ComboBox() {cbBox}, cbData)
    End Sub

    Public Sub FillComboBox(ByRef cbBox() As Windows.Forms.ComboBox, ByVal cbData As Object)
        AddItemToComboBox(cbBox, cbData)
    End Sub

    ''' <summary>
    ''' Refills each box with the placeholder Ninguno followed by entries 1 through UBound(cbData),
    ''' so element 0 of the data array is never listed; cbData is late-bound, so each element only
    ''' needs a Name member.
    ''' </summary>
    Public Sub AddItemToComboBox(ByRef cbBox() As Windows.Forms.ComboBox, ByVal cbData As Object)
        Try
            For i = 0 To UBound(cbBox)
                cbBox(i).Items.Clear()
                cbBox(i).Items.Add("Ninguno")

                ' With a data array whose upper bound is 50, each box ends with 51 items: the
                ' placeholder plus "1: " through "50: ".
                For n = 1 To UBound(cbData)
                    cbBox(i).Items.Add(n & ": " & cbData(n).Name)
                Next
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try
    End Sub

#End Region

End Module

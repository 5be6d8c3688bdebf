' Event handlers that copy each control's value into the NPC record at index
' modGlobals.EditorIndex of modTypes.Npc as soon as the control changes. Most handlers write one
' numbered slot of that record's bool or int arrays, or one named field, with no checks. The quest
' and script lists keep ListBox row i paired with slot i of questList or scriptList. Adding writes
' to the slot numbered by the current row count, and deleting shifts later slots down before
' removing the row. Drop buttons call modGameEditors routines, and the weak-than type combo
' rebuilds the value combo's entries from enum names.
Partial Public Class frmNpc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The combo position is stored exactly as given, so -1 is written if the selection is ever
    ''' cleared.
    ''' </summary>
    Private Sub cmbLight_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLight.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).light = cmbLight.SelectedIndex
    End Sub

    Private Sub btnAddQuest_Click(sender As Object, e As EventArgs) Handles btnAddQuest.Click
        Dim tmpQuestIndex As Integer
        ' Row 0 of the quest combo is refused along with anything above 255, so only quest numbers
        ' 1 to 255 can be added.
        If cmbQuestList.SelectedIndex <= 0 Or cmbQuestList.SelectedIndex > 255 Then Exit Sub
        ' A quest whose trimmed name is empty counts as undefined and is reported instead of
        ' added.
        If Trim$(modQuests.Quest(cmbQuestList.SelectedIndex).name) = vbNullString Then
            MsgBox("¡Misión invalida!")
        Else
            If Me.lstQuestList.Items.Count > 0 Then
                For i = 0 To Me.lstQuestList.Items.Count - 1
                    If Me.lstQuestList.Items(i) = modQuests.Quest(Me.cmbQuestList.SelectedIndex).name Then
                        Exit Sub
                    End If
                Next
            End If
            ' The current row count is both the new row's index and the questList slot that
            ' receives the quest number. For example, with two rows listed the quest becomes row 2
            ' and questList(2).
            tmpQuestIndex = Me.lstQuestList.Items.Count
            Me.lstQuestList.Items.Add(modQuests.Quest(Me.cmbQuestList.SelectedIndex).name)
            modTypes.Npc(modGlobals.EditorIndex).questList(tmpQuestIndex) = Me.cmbQuestList.SelectedIndex
        End If
    End Sub

    Private Sub btnDelQuest_Click(sender As Object, e As EventArgs) Handles btnDelQuest.Click
        With Me.lstQuestList
            ' The negative-index test stops the shift when no row is selected.
            If .Items.Count > 0 And .SelectedIndex >= 0 Then
                ' Moves later slots down one and clears the last listed slot before the row is
                ' removed, while SelectedIndex still points at it.
                For j As Integer = .SelectedIndex To .Items.Count - 2
                    modTypes.Npc(modGlobals.EditorIndex).questList(j) = modTypes.Npc(modGlobals.EditorIndex).questList(j + 1)
                Next
                ' Traced with three rows and row 0 selected: slots 1 and 2 move into 0 and 1, slot
                ' 2 is set to 0, and then row 0 is removed.
                modTypes.Npc(modGlobals.EditorIndex).questList(.Items.Count - 1) = 0
                .Items.RemoveAt(.SelectedIndex)
            End If
        End With
    End Sub

    Private Sub chkScript_CheckedChanged(sender As Object, e As EventArgs) Handles chkScript.CheckedChanged
        ' Each checkbox in this form owns one fixed bool slot; here slot 9 follows the script
        ' checkbox.
        modTypes.Npc(modGlobals.EditorIndex).bool(9) = chkScript.Checked
    End Sub

    Private Sub btnAddScript_Click(sender As Object, e As EventArgs) Handles btnAddScript.Click
        ' The selection must pass modGameLogic.NotValid before the duplicate scan runs, so a
        ' rejected index never reaches scriptList.
        If modGameLogic.NotValid(cmbScript.SelectedIndex, 5) Then Exit Sub
        If Me.lstScriptList.Items.Count > 0 Then
            Dim i As Integer
            For i = 0 To Me.lstScriptList.Items.Count - 1
                ' Row i stands for scriptList(i), so the script number stored in each listed
                ' slot is compared with the selected one.
                If modTypes.Npc(modGlobals.EditorIndex).scriptList(i).num = cmbScript.SelectedIndex Then Exit Sub
            Next
        End If
        ' Taking the row count before Add keeps the new row and the scriptList slot filled below
        ' paired, as btnDelScript_Click expects.
        Dim tmpScriptIndex As UShort = lstScriptList.Items.Count
        Dim scriptText As String = $"{numScriptInterval.Value}ms {cmbScript.Items(cmbScript.SelectedIndex)} ({txtScriptVariable.Text}) Anim#{numScriptFrame.Value}"
        Me.lstScriptList.Items.Add(scriptText)
        ' All four fields of the slot are written after the row exists, so the slot and the row
        ' share index tmpScriptIndex.
        modTypes.Npc(modGlobals.EditorIndex).scriptList(tmpScriptIndex).num = cmbScript.SelectedIndex
        modTypes.Npc(modGlobals.EditorIndex).scriptList(tmpScriptIndex).interval = numScriptInterval.Value
        modTypes.Npc(modGlobals.EditorIndex).scriptList(tmpScriptIndex).variable = Trim(txtScriptVariable.Text)
        modTypes.Npc(modGlobals.EditorIndex).scriptList(tmpScriptIndex).frame = numScriptFrame.Value
    End Sub

    Private Sub btnDelScript_Click(sender As Object, e As EventArgs) Handles btnDelScript.Click
        With Me.lstScriptList
            If .Items.Count > 0 And .SelectedIndex >= 0 Then
                ' Later slots move down one and the last listed slot's four fields are cleared
                ' while SelectedIndex still names the row, because RemoveAt below changes it.
                For j As Integer = .SelectedIndex To .Items.Count - 2
                    modTypes.Npc(modGlobals.EditorIndex).scriptList(j).num = modTypes.Npc(modGlobals.EditorIndex).scriptList(j + 1).num
                    modTypes.Npc(modGlobals.EditorIndex).scriptList(j).interval = modTypes.Npc(modGlobals.EditorIndex).scriptList(j + 1).interval
                    modTypes.Npc(modGlobals.EditorIndex).scriptList(j).variable = modTypes.Npc(modGlobals.EditorIndex).scriptList(j + 1).variable
                    modTypes.Npc(modGlobals.EditorIndex).scriptList(j).frame = modTypes.Npc(modGlobals.EditorIndex).scriptList(j + 1).frame
                Next
                modTypes.Npc(modGlobals.EditorIndex).scriptList(.Items.Count - 1).num = 0
                modTypes.Npc(modGlobals.EditorIndex).scriptList(.Items.Count - 1).interval = 0
                modTypes.Npc(modGlobals.EditorIndex).scriptList(.Items.Count - 1).variable = ""
                modTypes.Npc(modGlobals.EditorIndex).scriptList(.Items.Count - 1).frame = 0
                .Items.RemoveAt(.SelectedIndex)
            End If
        End With
    End Sub

    Private Sub chkNoName_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoName.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(10) = chkNoName.Checked
    End Sub

    Private Sub numXOffset_ValueChanged(sender As Object, e As EventArgs) Handles numXOffset.ValueChanged
        ' NumericUpDown.Value is a Decimal and is converted implicitly to the field's type when
        ' assigned; the other numeric handlers below do the same.
        modTypes.Npc(modGlobals.EditorIndex).offset.x = numXOffset.Value
    End Sub

    Private Sub numYOffset_ValueChanged(sender As Object, e As EventArgs) Handles numYOffset.ValueChanged
        modTypes.Npc(modGlobals.EditorIndex).offset.y = numYOffset.Value
    End Sub

    Private Sub chkIgnoreDamage_CheckedChanged(sender As Object, e As EventArgs) Handles chkIgnoreDamage.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(11) = chkIgnoreDamage.Checked
    End Sub

    ''' <summary>
    ''' The handler name differs from the control it handles; it stores the pathfinding combo's
    ''' position in int slot 12.
    ''' </summary>
    Private Sub cmbPath_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPathfinding.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).int(12) = cmbPathfinding.SelectedIndex
    End Sub

    Private Sub numCalaveras_ValueChanged(sender As Object, e As EventArgs) Handles numCalaveras.ValueChanged
        modTypes.Npc(modGlobals.EditorIndex).int(13) = numCalaveras.Value
    End Sub

    Private Sub numMagic_ValueChanged(sender As Object, e As EventArgs) Handles numMagic.ValueChanged
        modTypes.Npc(modGlobals.EditorIndex).int(9) = numMagic.Value
    End Sub

    Private Sub numDefense_ValueChanged(sender As Object, e As EventArgs) Handles numDefense.ValueChanged
        modTypes.Npc(modGlobals.EditorIndex).int(14) = numDefense.Value
    End Sub

    Private Sub cmbConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbConditions.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).int(11) = cmbConditions.SelectedIndex
    End Sub

    Private Sub chkEvent_CheckedChanged(sender As Object, e As EventArgs) Handles chkEvent.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(12) = chkEvent.Checked
    End Sub

    Private Sub cmbTileEffect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTileEffect.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).int(15) = cmbTileEffect.SelectedIndex
    End Sub

    Private Sub cmbAchievements_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAchievements.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).int(16) = cmbAchievements.SelectedIndex
    End Sub

    Private Sub chkNotBasicAttack_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotBasicAttack.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(13) = chkNotBasicAttack.Checked
    End Sub

    ''' <summary>
    ''' Although named for a shop checkbox, this handler is wired to chkLockDirectional and writes
    ''' the named lockDirectional field rather than a bool slot.
    ''' </summary>
    Private Sub chkShop_CheckedChanged(sender As Object, e As EventArgs) Handles chkLockDirectional.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).lockDirectional = chkLockDirectional.Checked
    End Sub

    Private Sub chkChest_CheckedChanged(sender As Object, e As EventArgs) Handles chkChest.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(15) = chkChest.Checked
    End Sub

    Private Sub numMagicDefense_ValueChanged(sender As Object, e As EventArgs) Handles numMagicDefense.ValueChanged
        modTypes.Npc(modGlobals.EditorIndex).int(17) = numMagicDefense.Value
    End Sub

    Private Sub cmbSpawnAtDeath_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSpawnAtDeath.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).int(18) = cmbSpawnAtDeath.SelectedIndex
    End Sub

    Private Sub chkBlacksmith_CheckedChanged(sender As Object, e As EventArgs) Handles chkBlacksmith.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(16) = chkBlacksmith.Checked
    End Sub

    Private Sub chkMasterSkill_CheckedChanged(sender As Object, e As EventArgs) Handles chkMasterSkill.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(17) = chkMasterSkill.Checked
    End Sub

    Private Sub cmbSwitchVariable_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSwitchVariable.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).int(19) = cmbSwitchVariable.SelectedIndex
    End Sub

    Private Sub chkClick_CheckedChanged(sender As Object, e As EventArgs) Handles chkClick.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(18) = chkClick.Checked
    End Sub

    Private Sub ChkMount_CheckedChanged(sender As Object, e As EventArgs) Handles chkMount.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(19) = chkMount.Checked
    End Sub

    Private Sub ChkDummy_CheckedChanged(sender As Object, e As EventArgs) Handles chkDummy.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(21) = chkDummy.Checked
    End Sub

    ' Es un dojo?
    Private Sub ChkDojo_CheckedChanged(sender As Object, e As EventArgs) Handles chkDojo.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(22) = chkDojo.Checked
    End Sub

    ' Está en festival?
    Private Sub chkFestival_CheckedChanged(sender As Object, e As EventArgs) Handles chkFestival.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(23) = chkFestival.Checked
    End Sub

    Private Sub chkStaticDefense_CheckedChanged(sender As Object, e As EventArgs) Handles chkStaticDefense.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(24) = chkStaticDefense.Checked
    End Sub

    ''' <summary>
    ''' Although named for another control, this handler follows chkLootToInventory and writes bool
    ''' slot 25.
    ''' </summary>
    Private Sub chkMole_CheckedChanged(sender As Object, e As EventArgs) Handles chkLootToInventory.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(25) = chkLootToInventory.Checked
    End Sub

    Private Sub numLocationX_ValueChanged(sender As Object, e As EventArgs) Handles numLocationX.ValueChanged
        ' vec(0) holds the location's x and y, while the separate location number goes to int slot
        ' 20.
        modTypes.Npc(modGlobals.EditorIndex).vec(0).x = numLocationX.Value
    End Sub

    Private Sub numLocationY_ValueChanged(sender As Object, e As EventArgs) Handles numLocationY.ValueChanged
        modTypes.Npc(modGlobals.EditorIndex).vec(0).y = numLocationY.Value
    End Sub

    Private Sub numLocation_ValueChanged(sender As Object, e As EventArgs) Handles numLocation.ValueChanged
        modTypes.Npc(modGlobals.EditorIndex).int(20) = numLocation.Value
    End Sub

    Private Sub chkNoShade_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoShade.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(26) = chkNoShade.Checked
    End Sub

    Private Sub numZoom_ValueChanged(sender As Object, e As EventArgs) Handles numZoom.ValueChanged
        modTypes.Npc(modGlobals.EditorIndex).int(21) = numZoom.Value
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).int(22) = cmbType.SelectedIndex
    End Sub

    Private Sub cmbProjectile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProjectile.SelectedIndexChanged
        modTypes.Npc(modGlobals.EditorIndex).int(23) = cmbProjectile.SelectedIndex
    End Sub

    Private Sub chkWorldBoss_CheckedChanged(sender As Object, e As EventArgs) Handles chkWorldBoss.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(27) = chkWorldBoss.Checked
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        ' True moves the selected drop up and False moves it down; the choice of drop is left to
        ' MoveNpcDrop.
        modGameEditors.MoveNpcDrop(True)
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        modGameEditors.MoveNpcDrop(False)
    End Sub

    Private Sub btnRemoveDrop_Click(sender As Object, e As EventArgs) Handles btnRemoveDrop.Click
        ' The list row is zero-based and one is added before the call, so row 0 is passed as drop
        ' 1. With no row selected, -1 becomes 0. UpdateNpcDrop and UpdateNpcDropList then run in
        ' that order.
        modGameEditors.RemoveNpcDrop(lstDrop.SelectedIndex + 1)
        modGameEditors.UpdateNpcDrop()
        modGameEditors.UpdateNpcDropList()
    End Sub

    Private Sub picSprite_Click(sender As Object, e As EventArgs) Handles picSprite.Click
        ' Each click flips the flag, so two clicks restore its earlier value.
        modGraphicsEditor.editorNpcDrawBlock = Not modGraphicsEditor.editorNpcDrawBlock
    End Sub

    Private Sub cmbWeakThanType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbWeakThanType.SelectedIndexChanged
        ' The type is stored before the value list is rebuilt. If the clear below raises a change
        ' event with index -1, the guard in cmbWeakThanValue_SelectedIndexChanged ignores it, and
        ' weakthan(0).value keeps its old number until a new entry is picked.
        modTypes.Npc(modGlobals.EditorIndex).weakthan(0).type = cmbWeakThanType.SelectedIndex
        Me.cmbWeakThanValue.Items.Clear()
        ' "Ninguno" always occupies row 0, so enum entries start at row 1.
        Me.cmbWeakThanValue.Items.Add("Ninguno")
        Select Case cmbWeakThanType.SelectedIndex
            Case 1 ' Clase
                ' Classes are listed from 1, so row i shows class i. Any other type index leaves
                ' only the "Ninguno" row.
                For i = 1 To modGeneral.GetEnumMax(Of modEnumerations.PlayerClass)()
                    Me.cmbWeakThanValue.Items.Add($"{i}: {modGeneral.GetNewEnumName(Of modEnumerations.PlayerClass)(i)}")
                Next
            Case 2 ' NPC
                ' NPC types are listed from 0, so row i shows type i - 1. For example, the entry
                ' "0: ..." sits at row 1.
                For i = 0 To modGeneral.GetEnumMax(Of modEnumerations._NpcType)()
                    Me.cmbWeakThanValue.Items.Add($"{i}: {modGeneral.GetNewEnumName(Of modEnumerations._NpcType)(i)}")
                Next
        End Select
    End Sub

    Private Sub cmbWeakThanValue_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbWeakThanValue.SelectedIndexChanged
        If cmbWeakThanValue.SelectedIndex < 0 Then Exit Sub
        ' The row position is stored rather than the number shown in the entry. Choosing class 2
        ' stores 2, but choosing NPC type 0 stores 1, and choosing "Ninguno" stores 0.
        modTypes.Npc(modGlobals.EditorIndex).weakthan(0).value = cmbWeakThanValue.SelectedIndex
    End Sub

    Private Sub chkLootShared_CheckedChanged(sender As Object, e As EventArgs) Handles chkLootShared.CheckedChanged
        modTypes.Npc(modGlobals.EditorIndex).bool(28) = chkLootShared.Checked
    End Sub

    Private Sub dudNpcRequiredId_SelectedItemChanged(sender As Object, e As EventArgs) Handles dudNpcRequiredId.SelectedItemChanged
        ' Only positions 0 to 500 are stored, and -1 (no item selected) is ignored.
        If Me.dudNpcRequiredId.SelectedIndex < 0 Or Me.dudNpcRequiredId.SelectedIndex > 500 Then Exit Sub
        modTypes.Npc(modGlobals.EditorIndex).requirement.npcId = dudNpcRequiredId.SelectedIndex
    End Sub

    Private Sub chkAvoidDebuff_CheckedChanged(sender As Object, e As EventArgs) Handles chkAvoidDebuff.CheckedChanged
        ' Convert.ToByte maps True to 1 and False to 0, so the field holds a byte rather than a
        ' Boolean.
        modTypes.Npc(modGlobals.EditorIndex).canAvoidDebuff = Convert.ToByte(chkAvoidDebuff.Checked)
    End Sub

    Private Sub dudLocationMap_SelectedItemChanged(sender As Object, e As EventArgs) Handles dudLocationMap.SelectedItemChanged
        ' Only map positions 0 to 300 are stored, and -1 (no selection) is ignored.
        If dudLocationMap.SelectedIndex < 0 Or dudLocationMap.SelectedIndex > 300 Then Exit Sub
        modTypes.Npc(modGlobals.EditorIndex).location.mapId = dudLocationMap.SelectedIndex
    End Sub

    Private Sub dudDeathAnimation_SelectedItemChanged(sender As Object, e As EventArgs) Handles dudDeathAnimation.SelectedItemChanged
        ' No range check is made here, so whatever position the control reports, including -1,
        ' goes into int slot 6.
        modTypes.Npc(modGlobals.EditorIndex).int(6) = dudDeathAnimation.SelectedIndex
    End Sub
End Class

' Item editor form that lists every item in a tree view and copies each edited control value into
' the shared Item array at EditorIndex. Button1 builds one top-level node per item type, each with
' a type icon and its items beneath it, while Button2 builds a single flat "All Items" list. Both
' load icon files 1 to GraphicFiles(8).Max into an ImageList, so file n sits at image index n-1,
' and both tag each item node with its item number. Selecting an item node passes that number to
' ItemEditorInit. The remaining handlers each write one control's value into the entry chosen by
' EditorIndex, and several of them first check its range.
Partial Public Class frmItem
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Holds one icon number per type node, indexed 0 to 34 in the same order as the entries of
        ' cmbType.
        Dim slot(0 To 34) As Integer

        ' Clears the tree first, so that the type nodes added below land at positions 0 to 34 and
        ' those positions match the type codes used for items later on.
        tvwList.Nodes.Clear()

        Dim x As Integer

        ' Reads cmbType.Items(0) to Items(34), so the combo must hold at least 35 entries for this
        ' loop to finish.
        For x = 0 To 34
            Select Case x
                Case 0 : slot(x) = 83 'Currency
                Case 1 : slot(x) = 19 'Weapon
                Case 2 : slot(x) = 27 'Chest
                Case 3 : slot(x) = 33 'Boot
                Case 4 : slot(x) = 32 'Shield
                Case 5 : slot(x) = 43 'Helm
                Case 6 : slot(x) = 24 'Ring
                Case 7 : slot(x) = 153 'Legs
                Case 8 : slot(x) = 332 'Drugs
                Case 9 : slot(x) = 15 'Scroll
                Case 10 : slot(x) = 445 'Survival
                Case 11 : slot(x) = 150 'Pack
                Case 12 : slot(x) = 541 'Fruit
                Case 13 : slot(x) = 505 'Hoe
                Case 14 : slot(x) = 671 'Seed
                Case 15 : slot(x) = 23 'Scythe
                Case 16 : slot(x) = 18 'Shovel
                Case 17 : slot(x) = 76 'Elite
                Case 18 : slot(x) = 387 'Quest
                Case 19 : slot(x) = 459 'Fishing
                Case 20 : slot(x) = 126 'Heads
                Case 21 : slot(x) = 124 'Trap
                Case 22 : slot(x) = 162 'blanks
                Case 23 : slot(x) = 199 'Announcer
                Case 24 : slot(x) = 314 'Gemspecial
                Case 25 : slot(x) = 270 'Jewel
                Case 26 : slot(x) = 368 'Talens
                Case 27 : slot(x) = 391 'Charms
                Case 28 : slot(x) = 352 'Titanium
                Case 29 : slot(x) = 111 'Scripts
                Case 30 : slot(x) = 474 'Bomb
                Case 31 : slot(x) = 487 'Highlander
                Case 32 : slot(x) = 614 'Highlander
                Case 33 : slot(x) = 232 'Technology
                Case 34 : slot(x) = 283 'Clickable
            End Select

            Dim NameType As String = cmbType.Items(x).ToString
            If NameType = "None" Then NameType = "ETC"
            ' Passes an empty key, so type nodes carry no numeric Name. The image index is the
            ' icon number minus one, because file 1.DSO is stored at index 0. For example,
            ' Weapon's 19 becomes index 18, which is the image loaded from 19.DSO.
            tvwList.Nodes.Add("", NameType, slot(x) - 1, slot(x) - 1)

        Next

        Dim ItemIcons As Image, imgList As ImageList

        imgList = New ImageList
        imgList.ImageSize = New Size(32, 32)

        ' The icon count comes from GraphicFiles(8).Max, and each file from 1 to that count is
        ' read in order so that its position in the list equals its number minus one.
        Dim amount As Integer = GraphicFiles(8).Max

        For tileSet As Integer = 1 To amount
            ItemIcons = GetImageFromFile(ReadFile($"{Application.StartupPath}\data files\graphics\icons\{tileSet}.DSO", True))
            ' Icons wider than 32 pixels are passed through ResizeIcon with AnimatedTypes.Item
            ' before being added. Narrower ones are added as they were read.
            If ItemIcons.Width > 32 Then ItemIcons = ResizeIcon(ItemIcons, AnimatedTypes.Item)
            imgList.Images.Add(ItemIcons)
        Next

        ' Attaches the list only after it is filled. From here on, node image indices refer to
        ' these icons.
        tvwList.ImageList = imgList

        ' Each item from 1 to 2000 goes under the top-level node whose position equals
        ' Item(i).Type, so every Type must fall between 0 and 34. The node key is the item number,
        ' and the text joins the number, the name and the sale price. For example, item 5 of type
        ' 1 with Pic 19 goes under Weapon with key "5" and image index 18.
        For i = 1 To 2000
            tvwList.Nodes(Item(i).Type).Nodes.Add(CStr(i), $"#{i} {Item(i).name} ${Item(i).GetSalePrice}", Item(i).Pic - 1, Item(i).Pic - 1)
        Next

    End Sub

    Private Sub tvwList_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwList.AfterSelect

        ' Top-level nodes have no parent. Selecting one does nothing, so only item nodes reach the
        ' editor.
        If IsNothing(tvwList.SelectedNode.Parent) Then
            Return
        End If

        ' Finds the selected node again through its parent's index and its own index, then reads
        ' its Name, which is the item number set when the tree was built. A Name that is not
        ' numeric stops the handler here.
        If IsNumeric(tvwList.Nodes(tvwList.SelectedNode.Parent.Index).Nodes(tvwList.SelectedNode.Index).Name) = False Then Exit Sub

        ' Int truncates and CInt converts the result, so a Name of "42" loads item 42 into the
        ' editor.
        ItemEditorInit(CInt(Int(tvwList.Nodes(tvwList.SelectedNode.Parent.Index).Nodes(tvwList.SelectedNode.Index).Name)))

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        tvwList.Nodes.Clear()
        ' Builds a single root node, so every item below becomes a child of node 0.
        tvwList.Nodes.Add("All Items")

        Dim ItemIcons As Image, imgList As ImageList

        imgList = New ImageList
        imgList.ImageSize = New Size(32, 32)

        Dim amount As Integer = GraphicFiles(8).Max

        For tileSet As Integer = 1 To amount
            ' Reads the same icon files as Button1 and keeps the same numbering. Here each image
            ' is added as read, with no width check.
            ItemIcons = GetImageFromFile(ReadFile(Application.StartupPath & "\data files\graphics\icons\" & tileSet & ".DSO", True))
            imgList.Images.Add(ItemIcons)
        Next

        tvwList.ImageList = imgList

        For i = 1 To 2000
            ' Nodes.Add returns the new node, and its Name is set to the item number. This lets
            ' tvwList_AfterSelect parse the number back out the same way it does for the typed
            ' tree.
            tvwList.Nodes(0).Nodes.Add("#" & CStr(i) & " " & Item(i).name).Name = CStr(i)
            ' The node just added is always the last child of the root, so Count - 1 reaches it.
            ' Only ImageIndex is set, so the selected image follows the tree's default.
            tvwList.Nodes(0).Nodes(tvwList.Nodes(0).Nodes.Count - 1).ImageIndex = Item(i).Pic - 1
        Next
    End Sub

    Private Sub cmbRecipe_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRecipe.SelectedIndexChanged

        ' Skips the write whenever NotValid flags EditorIndex against the bound of 2000.
        If NotValid(EditorIndex, 2000) Then
            Return
        End If

        ' Stores the combo position directly as the recipe number. When nothing is selected,
        ' SelectedIndex is -1.
        Item(EditorIndex).recipe = cmbRecipe.SelectedIndex
    End Sub

    Private Sub numSalePrice_ValueChanged(sender As Object, e As EventArgs) Handles numSalePrice.ValueChanged
        ' Index 0 and any index above 2000 are ignored. Because Or evaluates both comparisons, the
        ' check costs the same either way.
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub
        Item(EditorIndex).price = numSalePrice.Value
    End Sub

    Private Sub numLight_ValueChanged(sender As Object, e As EventArgs) Handles numLight.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub
        Item(EditorIndex).Int(MyItemInt.Light) = numLight.Value
    End Sub

    Private Sub numSpeed_ValueChanged(sender As Object, e As EventArgs) Handles numSpeed.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub
        Item(EditorIndex).Int(MyItemInt.Speed) = numSpeed.Value
    End Sub

    Private Sub numCritical_ValueChanged(sender As Object, e As EventArgs) Handles numCritical.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub
        Item(EditorIndex).Int(MyItemInt.Critical) = numCritical.Value
    End Sub

    Private Sub cmbRarity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRarity.SelectedIndexChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub
        Item(EditorIndex).Rarity = cmbRarity.SelectedIndex
    End Sub

    Private Sub cmbAccessReq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAccessReq.SelectedIndexChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub
        Item(EditorIndex).AccessReq = cmbAccessReq.SelectedIndex
    End Sub

    Private Sub numLevelReq_ValueChanged(sender As Object, e As EventArgs) Handles numLevelReq.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub
        Item(EditorIndex).LevelReq = numLevelReq.Value
    End Sub

    Private Sub numStatReq_ValueChanged(sender As Object, e As EventArgs) Handles numStatReq.ValueChanged
        ' Stat_Req is addressed from 1, so combo entry 0 writes slot 1, entry 1 writes slot 2, and
        ' so on.
        Item(EditorIndex).Stat_Req(cmbStatReq.SelectedIndex + 1) = numStatReq.Value
    End Sub

    Private Sub cmbStatReq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStatReq.SelectedIndexChanged
        ' Loads the chosen stat's requirement into numStatReq. If the value changes,
        ' numStatReq_ValueChanged fires and writes the same value back into the same slot, because
        ' cmbStatReq already points at it.
        numStatReq.Value = Item(EditorIndex).Stat_Req(cmbStatReq.SelectedIndex + 1)
    End Sub

    Private Sub cmbAchievements_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAchievements.SelectedIndexChanged
        ' Stores the combo position as the achievement number, so the combo's order must match the
        ' achievement numbering.
        Item(EditorIndex).Int(MyItemInt.Achievement) = cmbAchievements.SelectedIndex
    End Sub

    Private Sub cmbSexReq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSexReq.SelectedIndexChanged
        Item(EditorIndex).Int(MyItemInt.SexReq) = cmbSexReq.SelectedIndex
    End Sub

    Private Sub cmbBuffs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuffs.SelectedIndexChanged
        Item(EditorIndex).Int(MyItemInt.Buff) = cmbBuffs.SelectedIndex
    End Sub

    Private Sub chkCanSpell_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoCast.CheckedChanged
        ' Bound to chkNoCast, and stores its checked state in the noCast flag.
        Item(EditorIndex).Bool(MyItemBool.noCast) = chkNoCast.Checked
    End Sub

    Private Sub cmbNpc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbNpc.SelectedIndexChanged
        ' The combo position becomes the NPC number stored on the item.
        Item(EditorIndex).Int(MyItemInt.Npc) = cmbNpc.SelectedIndex
    End Sub

    Private Sub cmbSpecial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSpecial.SelectedIndexChanged
        Item(EditorIndex).Int(MyItemInt.Special) = cmbSpecial.SelectedIndex
    End Sub

    Private Sub numBuffDuration_ValueChanged(sender As Object, e As EventArgs) Handles numBuffDuration.ValueChanged
        ' Buff duration and interval live in separate slots of the same Int array, and each has
        ' its own control.
        Item(EditorIndex).Int(MyItemInt.buffDuration) = numBuffDuration.Value
    End Sub

    Private Sub numBuffInterval_ValueChanged(sender As Object, e As EventArgs) Handles numBuffInterval.ValueChanged
        Item(EditorIndex).Int(MyItemInt.buffInterval) = numBuffInterval.Value
    End Sub

    Private Sub numHonorReq_ValueChanged(sender As Object, e As EventArgs) Handles numHonorReq.ValueChanged
        Item(EditorIndex).Int(MyItemInt.HonorReq) = numHonorReq.Value
    End Sub

    Private Sub numHPRegen_ValueChanged(sender As Object, e As EventArgs) Handles numHPRegen.ValueChanged
        Item(EditorIndex).Int(MyItemInt.HPRegen) = numHPRegen.Value
    End Sub

    Private Sub numMPRegen_ValueChanged(sender As Object, e As EventArgs) Handles numMpRegen.ValueChanged
        Item(EditorIndex).Int(MyItemInt.MPRegen) = numMpRegen.Value
    End Sub

    Private Sub NumEnhancement_ValueChanged(sender As Object, e As EventArgs) Handles numEnhancement.ValueChanged
        Item(EditorIndex).Int(MyItemInt.Enhancement) = numEnhancement.Value
    End Sub

    Private Sub NumDefense_ValueChanged(sender As Object, e As EventArgs) Handles numDefense.ValueChanged
        Item(EditorIndex).Int(MyItemInt.Defense) = numDefense.Value
    End Sub

    Private Sub NumMagicDefense_ValueChanged(sender As Object, e As EventArgs) Handles numMagicDefense.ValueChanged
        Item(EditorIndex).Int(MyItemInt.MagicDefense) = numMagicDefense.Value
    End Sub

    Private Sub numTexture_ValueChanged(sender As Object, e As EventArgs) Handles numTexture.ValueChanged
        Item(EditorIndex).Int(MyItemInt.Texture) = numTexture.Value
    End Sub

    Private Sub cmbMaterial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMaterial.SelectedIndexChanged
        Item(EditorIndex).Int(MyItemInt.Material) = cmbMaterial.SelectedIndex
    End Sub

    Private Sub cmbElement_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbElement.SelectedIndexChanged
        ' Selecting an element loads both of its values. Each assignment that changes a value
        ' fires that control's ValueChanged handler, which writes the value back into the same
        ' slot, because cmbElement already points at the new element.
        numElement.Value = Item(EditorIndex).Element(cmbElement.SelectedIndex + 1)
        numElementChance.Value = Item(EditorIndex).ElementChance(cmbElement.SelectedIndex + 1)
    End Sub

    Private Sub numElementChance_ValueChanged(sender As Object, e As EventArgs) Handles numElementChance.ValueChanged
        ' As with stat requirements, combo entry 0 maps to element slot 1.
        Item(EditorIndex).ElementChance(cmbElement.SelectedIndex + 1) = numElementChance.Value
    End Sub

    Private Sub numElement_ValueChanged(sender As Object, e As EventArgs) Handles numElement.ValueChanged
        Item(EditorIndex).Element(cmbElement.SelectedIndex + 1) = numElement.Value
    End Sub

    Private Sub cmbAnimatedPaperdoll_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAnimatedPaperdoll.SelectedIndexChanged
        ' The paperdoll animation choice is stored as the combo position.
        Item(EditorIndex).Int(MyItemInt.animated_paperdoll) = cmbAnimatedPaperdoll.SelectedIndex
    End Sub

    Private Sub numLuck_ValueChanged(sender As Object, e As EventArgs) Handles numLuck.ValueChanged
        Item(EditorIndex).Int(MyItemInt.luck) = numLuck.Value
    End Sub

    Private Sub numEXPPenaltyReduction_ValueChanged(sender As Object, e As EventArgs) Handles numEXPPenaltyReduction.ValueChanged
        Item(EditorIndex).Int(MyItemInt.exp_lost) = numEXPPenaltyReduction.Value
    End Sub

    Private Sub cmbMentorReq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMentorReq.SelectedIndexChanged
        ' The mentor requirement is stored as the combo position in the UInt16 slot array.
        Item(EditorIndex).UInt16(MyItemUInt16.reqMentor) = cmbMentorReq.SelectedIndex
    End Sub

    Private Sub numMPReduction_ValueChanged(sender As Object, e As EventArgs) Handles numMPReduction.ValueChanged
        Item(EditorIndex).UInt16(MyItemUInt16.mpReduce) = numMPReduction.Value
    End Sub

    Private Sub chkHPConsume_CheckedChanged(sender As Object, e As EventArgs) Handles chkHPConsume.CheckedChanged
        Item(EditorIndex).Bool(MyItemBool.hpConsume) = chkHPConsume.Checked
    End Sub

    Private Sub numMoleHp_ValueChanged(sender As Object, e As EventArgs) Handles numMoleHp.ValueChanged
        Item(EditorIndex).UInt16(MyItemUInt16.hpMole) = numMoleHp.Value
    End Sub

    Private Sub numLootMagnet_ValueChanged(sender As Object, e As EventArgs) Handles numLootMagnet.ValueChanged
        ' The loot magnet value goes into the extraStat table under its tree-cutting entry.
        Item(EditorIndex).extraStat(_ItemExtraStat.treecut_LootMagnet) = numLootMagnet.Value
    End Sub

    Private Sub TxtColor_TextChanged(sender As Object, e As EventArgs) Handles txtColor.TextChanged
        ' Stores the text exactly as typed, on every keystroke.
        Item(EditorIndex).stringList(ItemString.color) = txtColor.Text
    End Sub

    Private Sub numFishingLuck_ValueChanged(sender As Object, e As EventArgs) Handles numFishingLuck.ValueChanged
        Item(EditorIndex).extraStat(_ItemExtraStat.fishing_Luck) = numFishingLuck.Value
    End Sub

    Private Sub numAvoidDodge_ValueChanged(sender As Object, e As EventArgs) Handles numAvoidDodge.ValueChanged
        Item(EditorIndex).extraStat(_ItemExtraStat.exploring_AvoidDodge) = numAvoidDodge.Value
    End Sub

    Private Sub txtPaperdollOffset_TextChanged(sender As Object, e As EventArgs) Handles txtPaperdollOffset.TextChanged
        ' Parses the offset text with StringToVectorXY each time the text changes, so partial
        ' input is parsed as it is typed.
        Item(EditorIndex).Paperdoll.Offset = StringToVectorXY(txtPaperdollOffset.Text)
    End Sub

    Private Sub cmbRemoveIf_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRemoveIf.SelectedIndexChanged
        Item(EditorIndex).UInt16(MyItemUInt16.removeif) = cmbRemoveIf.SelectedIndex
    End Sub

    Private Sub txtPaperdollColor_TextChanged(sender As Object, e As EventArgs) Handles txtPaperdollColor.TextChanged
        Item(EditorIndex).stringList(ItemString.PaperdollColor) = txtPaperdollColor.Text
        ' Redraws the paperdoll preview right after the color is stored, so the preview uses the
        ' new color.
        EditorItem_DrawPaperdoll()
    End Sub

    Private Sub numDodge_ValueChanged(sender As Object, e As EventArgs) Handles numDodge.ValueChanged
        ' The dodge, skull, bronze skull, EXP penalty and bleeding fields all live in the item's
        ' attribute structure.
        Item(EditorIndex).attribute.dodge = numDodge.Value
    End Sub

    Private Sub numSkull_ValueChanged(sender As Object, e As EventArgs) Handles numSkull.ValueChanged
        Item(EditorIndex).attribute.skull = numSkull.Value
    End Sub

    Private Sub numBronzeSkull_ValueChanged(sender As Object, e As EventArgs) Handles numBronzeSkull.ValueChanged
        Item(EditorIndex).attribute.bronzeSkull = numBronzeSkull.Value
    End Sub

    Private Sub numExpPenalty_ValueChanged(sender As Object, e As EventArgs) Handles numExpPenalty.ValueChanged
        Item(EditorIndex).attribute.expPenalty = numExpPenalty.Value
    End Sub

    Private Sub cmbScript_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbScript.SelectedIndexChanged
        ' The script number is the combo position.
        Item(EditorIndex).scriptnum = cmbScript.SelectedIndex
    End Sub

    Private Sub chkVitalPercentage_CheckedChanged(sender As Object, e As EventArgs) Handles chkVitalPercentage.CheckedChanged
        ' Stores whether the consumable's vital value is treated as a percentage.
        Item(EditorIndex).consumable.percentage = chkVitalPercentage.Checked
    End Sub

    Private Sub numSpecialSalePrice_ValueChanged(sender As Object, e As EventArgs) Handles numSpecialSalePrice.ValueChanged
        ' The special sale price is stored separately from price, which numSalePrice sets.
        Item(EditorIndex).specialPrice = numSpecialSalePrice.Value
    End Sub

    Private Sub numBleedingDamage_ValueChanged(sender As Object, e As EventArgs) Handles numBleedingDamage.ValueChanged
        Item(EditorIndex).attribute.bleedingDamage = numBleedingDamage.Value
    End Sub


End Class

' Loads stored NPC, resource, spell and shop records into their open editor forms, keeps the NPC
' drop list and shop trade list in step with the records, and resets the per-index changed flags.
' Each Init routine exits unless its form is visible, turns the form's 0-based list selection into
' the 1-based EditorIndex shared by every helper here, copies fields into controls, and marks that
' index in the matching changed array. The NPC drop helpers edit Npc(EditorIndex) directly and
' then redraw the list, so EditorIndex must already point at the record on screen. The projectile
' routines close that editor, clear its flags and data, and then ask for fresh data.
Imports ORPGCore.Enums

Partial Module modGameEditors

    ''' <summary>
    ''' Fills frmNpc from Npc(EditorIndex). Control ranges are widened before values are assigned,
    ''' because a scrollbar or NumericUpDown throws when given a value outside its Minimum..Maximum.
    ''' Any exception goes to GetExceptionInfo, and the rest of the fields are then left unloaded
    ''' and NPC_Changed is not set.
    ''' </summary>
    Public Sub NpcEditorInit()
        Dim i As Integer
        Dim tmpNpcScript As String

        Try

            If Not frmNpc.Visible Then Exit Sub

            With frmNpc

                ' The list is 0-based and the Npc array is 1-based, so list row 0 edits Npc(1).
                EditorIndex = frmNpc.lstIndex.SelectedIndex + 1

                ' Empty or Nothing text is replaced with "" so the Trim calls below always get a
                ' real string.
                If String.IsNullOrEmpty(Npc(EditorIndex).AttackSay) Then Npc(EditorIndex).AttackSay = ""
                If String.IsNullOrEmpty(Npc(EditorIndex).Name) Then Npc(EditorIndex).Name = ""

                .scrlSpell.Maximum = 10

                ' Maximums go up to Integer.MaxValue first so large stored experience, health,
                ' spawn time and hit counts can be assigned without going out of range.
                .numExp.Maximum = Integer.MaxValue
                .numHealth.Maximum = Integer.MaxValue
                .numSpawnSecs.Maximum = Integer.MaxValue
                .numCalaveras.Maximum = Integer.MaxValue

                .txtName.Text = Trim(Npc(EditorIndex).Name)
                .txtAttackSay.Text = Trim(Npc(EditorIndex).AttackSay)
                ' An out-of-range sprite is reset to 0 in the record itself, so the scrollbar
                ' assignment on the next line can't throw, and the corrected value stays in the
                ' NPC.
                If Npc(EditorIndex).int(NpcInt.Sprite) < 0 Or Npc(EditorIndex).int(NpcInt.Sprite) > .scrlSprite.Maximum Then Npc(EditorIndex).int(NpcInt.Sprite) = 0 'npc sprite validation
                .scrlSprite.Value = Npc(EditorIndex).int(NpcInt.Sprite)
                .cmbBehaviour.SelectedIndex = Npc(EditorIndex).behaviour
                .cmbCategory.SelectedIndex = Npc(EditorIndex).category
                .cmbPathfinding.SelectedIndex = Npc(EditorIndex).int(NpcInt.Pathfinding)
                .cmbLight.SelectedIndex = Npc(EditorIndex).Light
                .txtAttackSound.Text = Npc(EditorIndex).AttackSound
                .cmbAnimation.SelectedIndex = Npc(EditorIndex).int(NpcInt.Animation)
                .scrlMoveSpeed.Value = Npc(EditorIndex).int(NpcInt.Speed)
                .cmbConditions.SelectedIndex = Npc(EditorIndex).int(NpcInt.Conditions)
                .cmbTileEffect.SelectedIndex = Npc(EditorIndex).int(NpcInt.MoveEffect)
                .cmbAchievements.SelectedIndex = Npc(EditorIndex).int(NpcInt.Achievements)
                .chkEvent.Checked = Npc(EditorIndex).bool(_NpcBool._event)
                .chkNotBasicAttack.Checked = Npc(EditorIndex).bool(_NpcBool.notBasicAttack)
                .chkChest.Checked = Npc(EditorIndex).bool(_NpcBool.Chest)
                .chkBlacksmith.Checked = Npc(EditorIndex).bool(_NpcBool.Blacksmith)
                .chkMasterSkill.Checked = Npc(EditorIndex).bool(_NpcBool.MasterSkill)
                .chkClick.Checked = Npc(EditorIndex).bool(_NpcBool.Click)
                .chkMount.Checked = Npc(EditorIndex).bool(_NpcBool.MountSeller)
                .chkDummy.Checked = Npc(EditorIndex).bool(_NpcBool.Dummy)
                .chkDojo.Checked = Npc(EditorIndex).bool(_NpcBool.Dojo)
                .chkFestival.Checked = Npc(EditorIndex).bool(_NpcBool.Festival)
                .chkLootToInventory.Checked = Npc(EditorIndex).bool(_NpcBool.lootInventory)
                .chkStaticDefense.Checked = Npc(EditorIndex).bool(_NpcBool.staticDefense)
                .cmbSwitchVariable.SelectedIndex = Npc(EditorIndex).int(NpcInt.SwitchVariable)
                .numMagicDefense.Value = Npc(EditorIndex).int(NpcInt.MDEF)
                .cmbSpawnAtDeath.SelectedIndex = Npc(EditorIndex).int(NpcInt.SpawnWhenDeath)
                .numRange.Value = Npc(EditorIndex).Range
                .numFire.Text = Npc(EditorIndex).element(Elements.Fire)
                .numIce.Text = Npc(EditorIndex).element(Elements.Ice)
                .numHerb.Text = Npc(EditorIndex).element(Elements.Nature)

                .numDamage.Text = Npc(EditorIndex).int(NpcInt.Damage)
                .numMagic.Value = Npc(EditorIndex).int(NpcInt.Magic)
                .numDefense.Value = Npc(EditorIndex).int(NpcInt.Defense)
                .txtLevel.Text = Npc(EditorIndex).int(NpcInt.Level)
                .numHealth.Text = Npc(EditorIndex).int(NpcInt.MaxHP)
                .numExp.Value = Npc(EditorIndex).int(NpcInt.Exp)

                .numLocation.Value = Npc(EditorIndex).int(NpcInt.LocationVariable)
                .numLocationX.Value = Npc(EditorIndex).vec(0).x
                .numLocationY.Value = Npc(EditorIndex).vec(0).y

                .dudDeathAnimation.SelectedIndex = Npc(EditorIndex).int(NpcInt.DeathAnimation)
                .numSpawnSecs.Value = Npc(EditorIndex).int(NpcInt.SpawnSeconds)

                .chkNoShade.Checked = Npc(EditorIndex).bool(_NpcBool.noshade)
                .chkWorldBoss.Checked = Npc(EditorIndex).bool(_NpcBool.worldBoss)
                .chkLootShared.Checked = Npc(EditorIndex).bool(_NpcBool.lootShared)
                .chkScript.Checked = Npc(EditorIndex).bool(_NpcBool.Script)
                .chkNoName.Checked = Npc(EditorIndex).bool(_NpcBool.hideName)
                .chkIgnoreDamage.Checked = Npc(EditorIndex).bool(_NpcBool.IgnoreDamage)
                .chkInmortal.Checked = Npc(EditorIndex).bool(_NpcBool._inmortal)

                .numXOffset.Value = Npc(EditorIndex).offset.x
                .numYOffset.Value = Npc(EditorIndex).offset.y
                .numZoom.Value = Npc(EditorIndex).int(NpcInt.Zoom)

                .cmbType.SelectedIndex = Npc(EditorIndex).int(NpcInt.Type)
                .cmbProjectile.SelectedIndex = Npc(EditorIndex).int(NpcInt.ProjectilNum)
                .numCalaveras.Value = Npc(EditorIndex).int(NpcInt.HitPerDamage)

                .cmbRequireVar.SelectedIndex = Npc(EditorIndex).requireVar

                .numCardDrop.Value = Npc(EditorIndex).cardDrop
                .cmbCardNum.SelectedIndex = Npc(EditorIndex).cardId
                .dudNpcRequiredId.SelectedIndex = Npc(EditorIndex).requirement.npcId
                .dudLocationMap.SelectedIndex = Npc(EditorIndex).location.mapId

                .chkAvoidDebuff.Checked = Npc(EditorIndex).canAvoidDebuff
                .chkLockDirectional.Checked = Npc(EditorIndex).lockDirectional

                ' Checklist row i shows bool(i + 1), so row 0 maps to flag index 1. The list must
                ' have no more rows than the bool array has entries past 0.
                For i = 0 To .chkList.Items.Count - 1
                    .chkList.SetItemChecked(i, Npc(EditorIndex).bool(i + 1))
                Next

                'spell
                .scrlSpell.Value = 1
                ' The spell slot selector starts at 1, so the spell number shown is always the
                ' NPC's first slot.
                .scrlSpellNum.Value = Npc(EditorIndex).Spell(1)

                ' These reads use whatever drop row is still selected from the previously shown
                ' NPC. UpdateNpcDropList then rebuilds the list and row 0 is selected.
                .numChance.Value = Npc(EditorIndex).DropChance(.lstDrop.SelectedIndex + 1)
                .cmbItem.SelectedIndex = Npc(EditorIndex).DropItem(.lstDrop.SelectedIndex + 1)
                .numValue.Value = Npc(EditorIndex).DropItemValue(.lstDrop.SelectedIndex + 1)

                'Quest List
                .lstQuestList.Items.Clear()

                ' Quest slots 0 to 5 are scanned, and only entries above 0 are listed, so the list
                ' can be shorter than six and has no gaps.
                For i = 0 To 5
                    If Npc(EditorIndex).QuestList(i) > 0 Then
                        .lstQuestList.Items.Add(Quest(Npc(EditorIndex).QuestList(i)).Name)
                    End If
                Next

                'Script List
                .lstScriptList.Items.Clear()

                For i = 0 To 5

                    If Npc(EditorIndex).ScriptList(i).Num > 0 Then

                        ' A script with Interval 500, Variable 3 and frame 2 shows as "500ms <enum
                        ' name>(3) #2", where the name is the _NpcScript member whose value is
                        ' Num.
                        tmpNpcScript = $"{Npc(EditorIndex).ScriptList(i).Interval}ms " & $"{[Enum].GetName(GetType(_NpcScript), Npc(EditorIndex).ScriptList(i).Num)}" & $"({Npc(EditorIndex).ScriptList(i).Variable}) #{Npc(EditorIndex).ScriptList(i).frame}"
                        .lstScriptList.Items.Add(tmpNpcScript)

                    End If

                Next

                .cmbWeakThanType.SelectedIndex = Npc(EditorIndex).weakthan(0).type

                'variables
                .cmbWeakThanValue.SelectedIndex = Npc(EditorIndex).weakthan(0).value


                ' The drop list has to be rebuilt before row 0 can be selected, because the Clear
                ' inside it empties the list.
                UpdateNpcDropList()

                .lstDrop.SelectedIndex = 0

            End With

            ' The sprite preview is drawn only after scrlSprite holds the checked value.
            Call EditorNpc_DrawSprite()

            NPC_Changed(EditorIndex) = True

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the NPC changed flags for indices 1 to 500. Index 0 is not touched.
    ''' </summary>
    Public Sub ClearChanged_NPC()
        Dim i As Integer

        For i = 1 To 500
            NPC_Changed(i) = False
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds lstDrop with exactly 16 rows, one per drop slot 1 to 16, so row r always stands for
    ''' slot r + 1.
    ''' </summary>
    Public Sub UpdateNpcDropList()

        With frmNpc

            Dim tmpText As String

            .lstDrop.Items.Clear()

            For i = 1 To 16

                ' A nonzero item number converts to True here. Slot 3 holding item 12 shows as "3:
                ' " followed by Item(12).Name, and an empty slot shows as "3: Vacio".
                If Npc(EditorIndex).DropItem(i) Then
                    tmpText = $"{i}: {Item(Npc(EditorIndex).DropItem(i)).Name}"
                    Call .lstDrop.Items.Add(tmpText)
                Else
                    tmpText = $"{i}: Vacio"
                    Call .lstDrop.Items.Add(tmpText)
                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Shows the selected drop slot's chance, item and amount. It does nothing when no row is
    ''' selected.
    ''' </summary>
    Public Sub UpdateNpcDrop()

        Dim i As Integer

        i = frmNpc.lstDrop.SelectedIndex

        If i < 0 Then Exit Sub

        With frmNpc

            ' The row index is shifted by one because drop slots start at 1.
            .numChance.Value = Npc(EditorIndex).DropChance(i + 1)
            .cmbItem.SelectedIndex = Npc(EditorIndex).DropItem(i + 1)
            .numValue.Value = Npc(EditorIndex).DropItemValue(i + 1)

        End With

    End Sub

    ''' <summary>
    ''' Swaps the selected drop slot with its neighbour. When move is True the neighbour is the slot
    ''' above, otherwise the slot below. For example, moving slot 4 up swaps slots 4 and 3. If slot
    ''' 3 was empty, the slot 4 drop goes into slot 3 and slot 4 is cleared.
    ''' </summary>
    Public Sub MoveNpcDrop(ByVal move As Boolean)
        Dim old_slot As Integer, new_slot As Integer
        ' The holder starts as all zeros, so an empty target slot leads to the clearing branch
        ' below.
        Dim dummy As New Tuple(Of UShort, UShort, UShort)(0, 0, 0)

        old_slot = frmNpc.lstDrop.SelectedIndex + 1
        If move Then
            new_slot = old_slot - 1
            ' old_slot is 0 only when nothing is selected (SelectedIndex -1). new_slot 0 means
            ' slot 1 can't move up.
            If old_slot = 0 Or new_slot = 0 Then Exit Sub
        Else
            new_slot = old_slot + 1
            ' Slot 16 is the last one and can't move down.
            If old_slot = 0 Or new_slot > 16 Then Exit Sub
        End If

        'Dummy
        If Npc(EditorIndex).DropItem(new_slot) > 0 Then
            ' The target slot's contents are saved before they are overwritten. Only slots with an
            ' item above 0 are saved.
            dummy = New Tuple(Of UShort, UShort, UShort)(Npc(EditorIndex).DropItem(new_slot), Npc(EditorIndex).DropItemValue(new_slot), Npc(EditorIndex).DropChance(new_slot))
        End If

        Npc(EditorIndex).DropItem(new_slot) = Npc(EditorIndex).DropItem(old_slot)
        Npc(EditorIndex).DropItemValue(new_slot) = Npc(EditorIndex).DropItemValue(old_slot)
        Npc(EditorIndex).DropChance(new_slot) = Npc(EditorIndex).DropChance(old_slot)

        ' A target that had no item gets no swap back. The source slot is zeroed instead, which
        ' also drops any value or chance left in the target without an item.
        If dummy.Item1 > 0 Then
            Npc(EditorIndex).DropItem(old_slot) = dummy.Item1
            Npc(EditorIndex).DropItemValue(old_slot) = dummy.Item2
            Npc(EditorIndex).DropChance(old_slot) = dummy.Item3
        Else
            RemoveNpcDrop(old_slot)
        End If

        ' UpdateNpcDrop reads through the still-selected row, which now shows the swapped-in
        ' contents. The list is rebuilt after it so the item names match the new order.
        UpdateNpcDrop()
        UpdateNpcDropList()

    End Sub

    ''' <summary>
    ''' Empties one drop slot by zeroing its item, amount and chance. An SByte is enough for slot
    ''' numbers 1 to 16.
    ''' </summary>
    Public Sub RemoveNpcDrop(ByVal slot As SByte)

        Npc(EditorIndex).DropItem(slot) = 0
        Npc(EditorIndex).DropItemValue(slot) = 0
        Npc(EditorIndex).DropChance(slot) = 0

    End Sub

#Region "Resource Editor"

    ''' <summary>
    ''' Fills frmResource from Resource(EditorIndex). Unlike the NPC and shop routines, it has no
    ''' exception handler, so errors reach the caller.
    ''' </summary>
    Public Sub ResourceEditorInit()

        With frmResource

            If Not .Visible Then Exit Sub

            EditorIndex = .lstIndex.SelectedIndex + 1

            ' Both image scrollbars are limited to the number of loaded resource textures before
            ' the stored image numbers are assigned.
            .scrlExhaustedPic.Maximum = GraphicFiles(MyTexture.resource).Max
            .scrlNormalPic.Maximum = GraphicFiles(MyTexture.resource).Max

            .txtName.Text =                         Resource(EditorIndex).Name
            .txtMessage.Text =                      Resource(EditorIndex).SuccessMessage
            .txtMessage2.Text =                     Resource(EditorIndex).ESName
            .cmbType.SelectedIndex =                Resource(EditorIndex).ResourceType
            .scrlNormalPic.Value =                  Resource(EditorIndex).ResourceImage
            .scrlExhaustedPic.Value =               Resource(EditorIndex).ExhaustedImage
            .chkNormalAnim.Checked =                Resource(EditorIndex).NormalAnim
            .chkNormalRandom.Checked =              Resource(EditorIndex).NormalRandom
            .cmbAchievements.SelectedIndex =        Resource(EditorIndex).Int(MyResourceInt.Achievement)
            .numManaCost.Value =                    Resource(EditorIndex).Int(MyResourceInt.ManaCost)
            .numExp.Value =                         Resource(EditorIndex).Int(MyResourceInt.EXP)
            .numLevelReq.Value =                    Resource(EditorIndex).Int(MyResourceInt.levelReq)
            .cmbLighting.SelectedIndex =            Resource(EditorIndex).Int(MyResourceInt.lighting)
            ' The tool type is assigned only when it is below 8. Otherwise the combo keeps its
            ' previous selection.
            If Resource(EditorIndex).toolType < 8 Then .cmbToolType.SelectedIndex = Resource(EditorIndex).toolType
            .cmbToolRequired.SelectedIndex =        Resource(EditorIndex).toolRequired
            .scrlHealth.Value =                     Resource(EditorIndex).Health
            .scrlRespawn.Value =                    Resource(EditorIndex).RespawnTime
            .scrlAnimation.Value =                  Resource(EditorIndex).animation

            ' The reward selector starts at entry 1, and the three fields after it read
            ' reward.all(1).
            .scrlSelectItem.Value = 1
            .scrlItemReward.Value = Resource(EditorIndex).reward.all(.scrlSelectItem.Value).id
            .scrlItemVal.Value = Resource(EditorIndex).reward.all(.scrlSelectItem.Value).value
            .numItemLuck.Value = Resource(EditorIndex).reward.all(.scrlSelectItem.Value).chance
            .chkActiveReward.Checked = Resource(EditorIndex).reward.active

            ' The form was already visible at the top check, so this assignment changes nothing on
            ' a normal run.
            .Visible = True

        End With

        ' The preview is drawn from the image scrollbars set above, so it has to come after them.
        Call EditorResource_DrawSprite()
        Resource_Changed(EditorIndex) = True

    End Sub

#End Region

#Region "Spell Editor"

    ''' <summary>
    ''' Fills frmSpell from Spell(EditorIndex). It has no exception handler, so an out-of-range
    ''' value stops the load at that control and Spell_Changed is not set.
    ''' </summary>
    Public Sub SpellEditorInit()
        Dim i As Integer

        If Not frmSpell.Visible Then Exit Sub

        EditorIndex = frmSpell.lstIndex.SelectedIndex + 1

        ' Only Nothing is replaced here. ESName and Desc are trimmed as they stand.
        If Spell(EditorIndex).Name Is Nothing Then Spell(EditorIndex).Name = ""

        With frmSpell

            ' Ranges are set before the values below are assigned. Animations, area and range are
            ' capped at 255, and map at 300.
            .scrlAnimCast.Maximum = 255
            .scrlAnim.Maximum = 255
            .scrlAOE.Maximum = 255

            .scrlRange.Maximum = 255
            .scrlMap.Maximum = 300

            ' The class combo is rebuilt each time with "None" at row 0, so ClassReq 0 means no
            ' class and ClassReq n selects Classes(n).
            .cmbClass.Items.Clear()
            Call .cmbClass.Items.Add("None")

            For i = 1 To Max_Classes
                Call .cmbClass.Items.Add(Trim(Classes(i).Name))
            Next

            .cmbBuffType.SelectedIndex = Spell(EditorIndex).BuffType
            .cmbStat.SelectedIndex = Spell(EditorIndex).Stat
            .cmbCase.SelectedIndex = Spell(EditorIndex).Cases
            .chkElementBased.Checked = Spell(EditorIndex).ElementBased
            .chkClassBasic.Checked = Spell(EditorIndex).ClassBasic
            .chkCastWalking.Checked = Spell(EditorIndex).CastWalking
            .numHPCost.Value = Spell(EditorIndex).HpCost

            .txtName.Text = Trim(Spell(EditorIndex).Name)
            .txtESName.Text = Trim(Spell(EditorIndex).ESName)
            .txtDesc.Text = Trim(Spell(EditorIndex).Desc)
            .cmbType.SelectedIndex = Spell(EditorIndex).Type
            .scrlMP.Value = Spell(EditorIndex).MpCost
            .scrlLevel.Value = Spell(EditorIndex).LevelReq
            .scrlAccess.Value = Spell(EditorIndex).AccessReq
            ' This must follow the rebuild above, or the index would point into an empty or stale
            ' list.
            .cmbClass.SelectedIndex = Spell(EditorIndex).ClassReq
            .scrlCast.Value = Spell(EditorIndex).CastTime
            .scrlCool.Value = Spell(EditorIndex).CDTime
            .scrlIcon.Value = Spell(EditorIndex).Icon
            .scrlMap.Value = Spell(EditorIndex).Map
            .scrlX.Value = Spell(EditorIndex).X
            .scrlY.Value = Spell(EditorIndex).Y
            .scrlDir.Value = Spell(EditorIndex).Dir
            .numVital.Value = Spell(EditorIndex).Vital
            .cmbFrame.SelectedIndex = Spell(EditorIndex).Frame
            .cmbProjectil.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.Projectil)
            .numEffectChance.Value = Spell(EditorIndex).Int(MySpellInt.EffectChance)
            .chkMaster.Checked = Spell(EditorIndex).Bool(MySpellBool.Master)
            .cmbMaster.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.Master)
            .cmbMasterCard.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.MasterCard)
            .cmbAchievement.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.Achievement)
            .cmbSpellLink.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.SpellLink)
            .cmbFrameCast.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.frame_cast)
            .numChanceValue.Value = Spell(EditorIndex).Int(MySpellInt.ChanceValue)
            .cmbChanceType.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.ChanceType)
            .numMasterAP.Value = Spell(EditorIndex).Int(MySpellInt.MasterAP)
            .cmbMasterStar.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.MasterStar)
            .cmbDamageCount.SelectedIndex = Spell(EditorIndex).Int(MySpellInt.DamageCount)
            .numProjectilCost.Value = Spell(EditorIndex).Int(MySpellInt.ProjectilCost)
            .numStopDuration.Value = Spell(EditorIndex).Int(MySpellInt.StopDuration)
            .chkCutGrass.Checked = Spell(EditorIndex).Bool(MySpellBool.CutGrass)
            .chkDirBased.Checked = Spell(EditorIndex).Bool(MySpellBool.dir_based)
            .chkCanUseWithTools.Checked = Spell(EditorIndex).Bool(MySpellBool.canUseWithTools)

            .scrlDuration.Value = Spell(EditorIndex).Duration
            .scrlInterval.Value = Spell(EditorIndex).Interval
            .scrlRange.Value = Spell(EditorIndex).Range
            .scrlNext.Value = Spell(EditorIndex).NextRank
            .scrlUses.Value = Spell(EditorIndex).NextUses
            .scrlMaxMob.Value = Spell(EditorIndex).MaxMob
            .chkAOE.Checked = Spell(EditorIndex).IsAoE
            .scrlAOE.Value = Spell(EditorIndex).AoE
            .scrlAnimCast.Value = Spell(EditorIndex).CastAnim
            .scrlAnim.Value = Spell(EditorIndex).SpellAnim
            .scrlStun.Value = Spell(EditorIndex).StunDuration

        End With

        Spell_Changed(EditorIndex) = True

    End Sub

    ''' <summary>
    ''' Clears the spell changed flags for indices 1 to 255.
    ''' </summary>
    Public Sub ClearChanged_Spell()
        Dim i As Integer

        For i = 1 To 255
            Spell_Changed(i) = False
        Next

    End Sub

#End Region

#Region "Shop Editor"

    ''' <summary>
    ''' Fills frmShop from Shop(EditorIndex), rebuilds both item combos, and redraws the trade list.
    ''' Any exception is passed to GetExceptionInfo and Shop_Changed is then left unset.
    ''' </summary>
    Public Sub ShopEditorInit()
        Try

            If Not frmShop.Visible Then Exit Sub
            EditorIndex = frmShop.lstIndex.SelectedIndex + 1

            With frmShop

                .txtName.Text = Trim(Shop(EditorIndex).Name)
                .numBuyRate.Value = Shop(EditorIndex).BuyRate
                .cmbType.SelectedIndex = Shop(EditorIndex).Type
                .scrlPic.Value = Shop(EditorIndex).Pic
                .cmbPriceItem.SelectedIndex = Shop(EditorIndex).PriceItem

                ' Both combos are cleared and refilled with "None" first, so row n holds item n
                ' for items 1 to 2000, matching how trade item numbers are stored.
                .cmbItem.Items.Clear()

                Call .cmbItem.Items.Add("None")
                .cmbCostItem.Items.Clear()
                Call .cmbCostItem.Items.Add("None")

                For i = 1 To 2000
                    Call .cmbItem.Items.Add(i & ": " & Trim(Item(i).Name))
                    Call .cmbCostItem.Items.Add(i & ": " & Trim(Item(i).Name))
                Next

                ' Both combos start at "None" rather than at a trade slot's item.
                .cmbItem.SelectedIndex = 0
                .cmbCostItem.SelectedIndex = 0
            End With

            ' The trade list is redrawn only after the item combos are filled.
            UpdateShopTrade()

            Shop_Changed(EditorIndex) = True

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds lstTradeItem with one row for each of the 36 trade slots of the current shop, so
    ''' row r stands for slot r + 1.
    ''' </summary>
    Public Sub UpdateShopTrade()
        Dim i As Long


        With frmShop

            Call .lstTradeItem.Items.Clear()

            For i = 1 To 36

                With Shop(EditorIndex).TradeItem(i)

                    ' A slot counts as empty only when both the sold item and the cost item are 0.
                    If (.Item = 0) And (.CostItem = 0) Then
                        frmShop.lstTradeItem.Items.Add("Empty Trade Slot")
                    Else

                        ' The line format depends on the sold item's type.
                        Select Case Item(.Item).Type

                            Case ITEM_TYPE_CONSUME
                                ' For consumables, ItemValue is used as a Crafting index, and the
                                ' name of that recipe's Reward item is shown next to the sold
                                ' item.
                                frmShop.lstTradeItem.Items.Add($"{i}: x1 {Item(.Item).Name} {Item(Crafting(.ItemValue).Reward).Name} for {.CostValue} x{Item(.CostItem).Name}")

                            Case Else
                                ' For other items, with ItemValue 5, CostValue 100 and RequiredVar
                                ' 2, the row reads "n: x5 <item> for 100 x<cost item> - (Req2)".
                                frmShop.lstTradeItem.Items.Add($"{i}: x{.ItemValue} {Trim(Item(.Item).Name)} for {.CostValue} x{Trim(Item(.CostItem).Name)} - (Req{.RequiredVar})")
                        End Select

                    End If

                End With

            Next i

            ' The list always has 36 rows, so row 0 always exists to select.
            .lstTradeItem.SelectedIndex = 0

        End With

    End Sub

    ''' <summary>
    ''' Clears the shop changed flags for indices 1 to 255.
    ''' </summary>
    Public Sub ClearChanged_Shop()
        Dim i As Integer

        For i = 1 To 255

            Shop_Changed(i) = False

        Next

    End Sub

#End Region

#Region "Projectile Editor"

    ''' <summary>
    ''' Closes the projectile editor. It resets Editor to 0, hides the form, and clears the changed
    ''' flags and all local projectile data before sending a data request with code 8.
    ''' </summary>
    Public Sub ProjectilEditorCancel()

        Editor = 0
        frmProjectile.Visible = False
        ClearChanged_Projectil()
        ClearProjectiles()
        Call SendRequestData(8)

    End Sub
    ''' <summary>
    ''' The loop sets flags 1 to 100 to False. The ReDim then replaces the array with a new 0 to 100
    ''' array whose entries all start as False.
    ''' </summary>
    Public Sub ClearChanged_Projectil()
        For i As Long = 1 To 100
            Projectil_Changed(i) = False
        Next
        ReDim Projectil_Changed(0 To 100)
    End Sub

    ''' <summary>
    ''' Calls ClearProjectile for projectile indices 1 to 100. Index 0 is not touched.
    ''' </summary>
    Public Sub ClearProjectiles()
        For i As Long = 1 To 100
            Call ClearProjectile(i)
        Next
    End Sub

#End Region

End Module

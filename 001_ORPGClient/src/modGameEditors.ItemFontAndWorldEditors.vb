' Fills the item, font and world editor forms from the in-memory Item, FontData and World arrays,
' and reads and writes the 30 world definitions as binary files. ItemEditorInit copies the item at
' EditorIndex into the frmItem controls, shows or hides frames based on the selected item type,
' and then marks that item as changed. FontEditorInit and WorldEditorInit both turn the list box
' selection into an array index by adding one. Load_World and Save_World read and write the same
' fields in the same order, and Load_World calls Save_World when any world file is absent.
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports ORPGCore.modGeneral
Imports ORPGClient.modTexture
Imports ORPGClient.modDatabase
Imports ORPGClient.modGraphicsEditor

Partial Module modGameEditors

    ''' <summary>
    ''' Does nothing while frmItem is hidden. A selectItem of 0 reloads the current EditorIndex
    ''' instead of switching items.
    ''' </summary>
    Sub ItemEditorInit(Optional ByVal selectItem As Integer = 0)

        Dim I As Long

        If frmItem.Visible = False Then Exit Sub
        If selectItem > 0 Then
            EditorIndex = selectItem
        End If
        With Item(EditorIndex)
            ' The paperdoll position combo goes back to its first entry on every load.
            frmItem.cmbPaperdollPos.SelectedIndex = 0

            frmItem.txtName.Text = Trim$(.Name)
            frmItem.txtDesc.Text = Trim$(.Desc)

            ' A picture number above the scroll bar maximum is reset to 0 in the stored item
            ' itself, not only on screen, so that the Value assignment stays in range.
            If .Pic > frmItem.scrlPic.Maximum Then .Pic = 0
            frmItem.scrlPic.Value = .Pic
            ' The rest of the method tests cmbType.SelectedIndex rather than .Type, so the combo
            ' index doubles as the item type.
            frmItem.cmbType.SelectedIndex = .Type
            frmItem.scrlAnim.Value = .Animation
            frmItem.chkStackable.Checked = .Stackable
            ' The Int array mixes kinds of data by slot: 0 to 2 feed numeric boxes, 3 to 7 hold
            ' combo indexes, and 8 to 20 are more numbers loaded further down.
            frmItem.cmbAchievements.SelectedIndex = .Int(3)
            frmItem.cmbSexReq.SelectedIndex = .Int(4)
            frmItem.cmbBuffs.SelectedIndex = .Int(5)
            frmItem.cmbNpc.SelectedIndex = .Int(6)
            frmItem.cmbSpecial.SelectedIndex = .Int(7)
            frmItem.lblRevision.Text = String.Format("Revision: {0}", .revision)
            ' Types 1 through 17 and type 27 show the equipment, element and vital frames and load
            ' the equipment-only fields. For example, type 5 takes this branch and type 20 goes to
            ' the Else.
            If (frmItem.cmbType.SelectedIndex >= 1 And frmItem.cmbType.SelectedIndex <= 16) OrElse frmItem.cmbType.SelectedIndex = 17 OrElse frmItem.cmbType.SelectedIndex = 27 Then ' weapons, armor, helmet and shield
                frmItem.fraEquipment.Visible = True
                frmItem.fraElements.Visible = True
                frmItem.fraVitals.Visible = True
                frmItem.numDamage.Value = .Data2

                frmItem.cmbTool.SelectedIndex = .Tool
                frmItem.scrlPaperwidth.Value = .paperWidth
                frmItem.numLight.Value = .Int(0)
                frmItem.numSpeed.Value = .Int(1)
                frmItem.numCritical.Value = .Int(2)
                frmItem.chkNoCast.Checked = .Bool(0)
                frmItem.chkHPConsume.Checked = .Bool(1)
                frmItem.txtColor.Text = .stringList(0)
                frmItem.txtPaperdollColor.Text = .stringList(1)
                frmItem.numFishingLuck.Value = .extraStat(0)
                frmItem.numAvoidDodge.Value = .extraStat(1)

                frmItem.numDodge.Value = .attribute.dodge
                frmItem.numSkull.Value = .attribute.skull
                frmItem.numBronzeSkull.Value = .attribute.bronzeSkull
                frmItem.numExpPenalty.Value = .attribute.expPenalty
                frmItem.numBleedingDamage.Value = .attribute.bleedingDamage

                ' The element combo keeps its selection from one item to the next. It falls back
                ' to the first entry only when nothing is selected. Element and ElementChance are
                ' read one past the combo index.
                If frmItem.cmbElement.SelectedIndex <= -1 Then frmItem.cmbElement.SelectedIndex = 0
                frmItem.numElement.Value = .Element(frmItem.cmbElement.SelectedIndex + 1)
                frmItem.numElementChance.Value = .ElementChance(frmItem.cmbElement.SelectedIndex + 1)
                frmItem.chkHair.Checked = (.isHair = 1)
                frmItem.chkOverol.Checked = (.Overol = 1)
                ' A speed below 100 is raised to 100 in the item data before it is shown.
                If .Speed < 100 Then .Speed = 100
                frmItem.scrlSpeed.Value = .Speed
                frmItem.scrlAddStr.Value = .Add_Stat(Stats.strength)
                frmItem.scrlAddEnd.Value = .Add_Stat(Stats.Agility)
                frmItem.scrlAddInt.Value = .Add_Stat(stats.intelligence)
                frmItem.scrlAddSpr.Value = .Add_Stat(stats.spirit)
                frmItem.scrlAddWill.Value = .Add_Stat(stats.will)
                frmItem.scrlAddAgi.Value = .Add_Stat(stats.endurance)
                frmItem.numEnhancement.Value = .Int(13)
                ' Only a value of exactly 1 ticks the box. The scroll bar set after this block
                ' still receives the raw ProjecTil value.
                If .ProjecTil = 1 Then
                    frmItem.chkProjectil.Checked = True
                Else
                    frmItem.chkProjectil.Checked = False
                End If

                frmItem.scrlPaperdoll.Value = .Paperdoll.sprite
                frmItem.txtPaperdollOffset.Text = VectorXYToString(.Paperdoll.offset)
                ' The second number is the paperdoll texture width divided by 64, so a 256-wide
                ' texture shows 4. With no sprite, the label keeps its earlier text.
                If .Paperdoll.sprite > 0 Then
                    frmItem.lblPaperwidth.Text = String.Format("Paper Width: {0} {1}", frmItem.scrlPaperwidth.Value, (PaperDollGFX(frmItem.scrlPaperdoll.Value).Size.X / 64))
                End If
            Else
                ' Non-equipment types hide these two frames but leave fraVitals unchanged, so the
                ' next block decides whether vitals show.
                frmItem.fraEquipment.Visible = False
                frmItem.fraElements.Visible = False
            End If
            frmItem.scrlProjectil.Value = .ProjecTil

            ' Types 22 and 28 show the projectile and vital frames, and type 31 shows only
            ' projectile. Types 1 to 16 and types above 17 show vitals. Only the Else case, types
            ' 0 and 17, hides the projectile frame. No branch hides fraVitals.
            If frmItem.cmbType.SelectedIndex = 22 OrElse frmItem.cmbType.SelectedIndex = 28 Then
                frmItem.gpbProjectil.Visible = True
                frmItem.fraVitals.Visible = True
            ElseIf frmItem.cmbType.SelectedIndex = 31 Then
                frmItem.gpbProjectil.Visible = True
            ElseIf frmItem.cmbType.SelectedIndex >= 1 AndAlso frmItem.cmbType.SelectedIndex <= 16 Then
                frmItem.fraVitals.Visible = True
            ElseIf frmItem.cmbType.SelectedIndex > 17 Then
                frmItem.fraVitals.Visible = True
            Else
                frmItem.gpbProjectil.Visible = False
            End If
            ' VitalMode is indexed directly by the 0-based combo index, unlike Element and
            ' Stat_Req, which add one.
            If frmItem.cmbVitalMode.SelectedIndex <= -1 Then frmItem.cmbVitalMode.SelectedIndex = 0
            frmItem.scrlVitalMod.Value = .VitalMode(frmItem.cmbVitalMode.SelectedIndex)
            frmItem.cmbRecipe.SelectedIndex = .recipe
            frmItem.scrlSpell.Value = .Data1
            ' The spell frame appears only for types 20 and 34.
            If frmItem.cmbType.SelectedIndex = 20 OrElse frmItem.cmbType.SelectedIndex = 34 Then
                frmItem.fraSpell.Visible = True

            Else
                frmItem.fraSpell.Visible = False
            End If
            frmItem.numSlot.Value = .amount
            frmItem.numBuffDuration.Value = .Int(8)
            frmItem.numBuffInterval.Value = .Int(9)
            frmItem.numHonorReq.Value = .Int(10)
            frmItem.numHPRegen.Value = .Int(11)
            frmItem.numMpRegen.Value = .Int(12)
            frmItem.numDefense.Value = .Int(14)
            frmItem.numMagicDefense.Value = .Int(15)
            frmItem.numTexture.Value = .Int(16)
            frmItem.cmbMaterial.SelectedIndex = .Int(17)

            frmItem.cmbAnimatedPaperdoll.SelectedIndex = .Int(18)
            frmItem.numLuck.Value = .Int(19)
            frmItem.numEXPPenaltyReduction.Value = .Int(20)
            frmItem.cmbMentorReq.SelectedIndex = .UInt16(0)
            frmItem.numMoleHp.Value = .UInt16(1)
            frmItem.numMPReduction.Value = .UInt16(2)
            frmItem.cmbRemoveIf.SelectedIndex = .UInt16(3)
            frmItem.numLootMagnet.Value = .extraStat(2)
            frmItem.cmbAccessReq.SelectedIndex = .AccessReq
            frmItem.numLevelReq.Value = .LevelReq
            frmItem.cmbStatReq.SelectedIndex = 0
            ' The stat requirement combo is reset to its first entry, so Stat_Req(1) is the value
            ' shown.
            frmItem.numStatReq.Value = .Stat_Req(frmItem.cmbStatReq.SelectedIndex + 1)
            ' The class list is rebuilt on every load: "None" at index 0, then classes 1 to 6 at
            ' indexes 1 to 6. The selection returns to None, while the checkbox reflects
            ' ClassReq(1).
            frmItem.cmbClassReq.Items.Clear()
            frmItem.cmbClassReq.Items.Add("None")
            For I = 1 To 6
                frmItem.cmbClassReq.Items.Add(Classes(I).Name)
            Next
            frmItem.cmbClassReq.SelectedIndex = 0
            frmItem.chkClassReq.Checked = (.ClassReq(1) = 1)
            frmItem.numSalePrice.Value = .price
            frmItem.numSpecialSalePrice.Value = .specialPrice
            frmItem.cmbBind.SelectedIndex = .BindType
            frmItem.cmbMType.SelectedIndex = .MType
            frmItem.numHP.Value = .HPBonus
            frmItem.numMP.Value = .MPBonus
            frmItem.cmbRarity.SelectedIndex = .Rarity
            frmItem.scrlWarpMap.Value = .WarpMap
            frmItem.scrlWarpX.Value = .WarpX
            frmItem.scrlWarpY.Value = .WarpY
            frmItem.cmbScript.SelectedIndex = .scriptnum
            frmItem.chkVitalPercentage.Checked = .consumable.percentage
            ' The animation maximum is set only after scrlAnim.Value was assigned near the top, so
            ' that value had to fit the earlier maximum.
            frmItem.scrlAnim.Maximum = 255
            ' The icon is drawn after scrlPic has its final value.
            Call EditorItem_DrawIcon()
        End With
        ' The item is flagged as changed on every load, whether or not anything was edited.
        Item_Changed(EditorIndex) = True
    End Sub

    ''' <summary>
    ''' With no list selection, SelectedIndex is -1 and spritenum becomes 0. The Font array is read
    ''' one past the font combo index. An exception is reported through GetExceptionInfo and
    ''' swallowed, and fields assigned before the failure keep their new values.
    ''' </summary>
    Public Sub FontEditorInit()

        Dim spritenum As Integer

        Try
            With frmEditor_Font
                spritenum = (.lstIndex.SelectedIndex + 1)
                .txtName.Text = FontData(spritenum).Name
                .numFont.Value = FontData(spritenum).Font(.cmbFont.SelectedIndex + 1)
                .numFontSprite.Value = FontData(spritenum).Sprite
                .numSeparation.Value = FontData(spritenum).Separation
                .numHeight.Value = FontData(spritenum).Height
            End With

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    Public Sub WorldEditorInit()

        Dim spritenum As Integer, i As Integer
        Dim tMapIndex As Integer

        Try
            With frmEditor_World
                spritenum = (.lstIndex.SelectedIndex + 1)
                .txtName.Text = World(spritenum).Name
                .numFiles.Value = World(spritenum).Files
                .numColumns.Value = World(spritenum).Column
                .numSizeX.Value = World(spritenum).sizeX
                .numSizeY.Value = World(spritenum).sizeY
                .numSprite.Value = World(spritenum).Sprite

                ' The number of map slots is files times columns; for example, 3 files by 4
                ' columns gives 12 slots.
                tMapIndex = CInt(.numFiles.Value * .numColumns.Value)

                .numOffsetX.Value = World(spritenum).offsetX
                .numOffsetY.Value = World(spritenum).offsetY

                If tMapIndex > 0 Then
                    .cmbSelect.Enabled = True
                    .cmbMap.Enabled = True
                    .cmbStatus.Enabled = True

                    ' Resizes Map so entries 1 to tMapIndex exist. Growing keeps the existing
                    ' entries, and shrinking drops the tail. Entry 0 is not used by this loop.
                    ReDim Preserve World(spritenum).Map(tMapIndex)

                    .cmbSelect.Items.Clear()
                    For i = 1 To tMapIndex
                        ' Each entry shows its slot number and the admin map name looked up by the
                        ' stored map number.
                        .cmbSelect.Items.Add("#" & i & " " & AdminInfo.Map(World(spritenum).Map(i).Num))
                    Next
                    ' When cmbSelect has no selection (-1), these lines read map slot 1.
                    .cmbMap.SelectedIndex = World(spritenum).Map(.cmbSelect.SelectedIndex + 1).Num
                    .cmbStatus.SelectedIndex = World(spritenum).Map(.cmbSelect.SelectedIndex + 1).Status
                Else
                    ' With zero slots, the map controls are disabled and Map is left at its
                    ' current size.
                    .cmbSelect.Enabled = False
                    .cmbMap.Enabled = False
                    .cmbStatus.Enabled = False
                End If
            End With

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' World slots 1 to 30 map to files named by slot number with a .DSO extension under data
    ''' files\data\world.
    ''' </summary>
    Public Sub Load_World()

        Dim FileName As String
        Dim FileStream As Integer
        Dim i As Integer
        Dim n As Integer, y As Integer
        Dim missing As Boolean

        Try
            For y = 1 To 30
                FileName = GetAppPath() & "\data files\data\world\" & y & ".DSO"

                ' A missing world file keeps the data in memory; missing files are written only
                ' after every existing one has been read.
                If Not FileExist(FileName) Then
                    missing = True
                    Continue For
                End If

                With World(y)
                    FileStream = FreeFile()
                    ' Fields are read in the exact order Save_World writes them, so a change to
                    ' either method must be made in both.
                    FileOpen(FileStream, FileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
                    Try
                        FileGetObject(FileStream, .Name)
                        FileGetObject(FileStream, .Files)
                        FileGetObject(FileStream, .Column)
                        FileGetObject(FileStream, .Sprite)
                        FileGetObject(FileStream, .sizeX)
                        FileGetObject(FileStream, .sizeY)
                        FileGetObject(FileStream, .offsetX)
                        FileGetObject(FileStream, .offsetY)

                        ' The slot count goes through CByte. A product above 255 throws an
                        ' overflow exception, which the outer Catch reports, and that stops the
                        ' remaining worlds from loading and skips Save_World.
                        If CByte(World(y).Files * .Column) > 0 Then
                            ' Map is resized to the slot count, keeping any entries already there.
                            ReDim Preserve .Map(CByte(.Files * .Column))

                            n = CByte(.Files * World(y).Column)
                            ' Each slot reads Num and then Status, matching the write order.
                            For i = 1 To n
                                FileGetObject(FileStream, .Map(i).Num)
                                FileGetObject(FileStream, .Map(i).Status)
                            Next
                        End If
                    Finally
                        ' The file is closed even when a read fails partway through.
                        FileClose(FileStream)
                    End Try
                End With
            Next
            ' When any file was missing, all 30 worlds are rewritten, and missing slots get
            ' whatever was in memory.
            If missing Then Call Save_World()
        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes every one of the 30 slots on each call, not only the ones that changed.
    ''' </summary>
    Public Sub Save_World()

        Dim FileName As String
        Dim FileStream As Integer
        Dim i As Integer
        Dim y As Integer

        Try
            For y = 1 To 30
                FileName = GetAppPath() & "\data files\data\world\" & y & ".DSO"
                FileStream = FreeFile()
                FileOpen(FileStream, FileName, OpenMode.Binary, OpenAccess.Write, OpenShare.Default, -1)
                Try
                    FilePutObject(FileStream, World(y).Name)
                    FilePutObject(FileStream, World(y).Files)
                    FilePutObject(FileStream, World(y).Column)
                    FilePutObject(FileStream, World(y).Sprite)
                    FilePutObject(FileStream, World(y).sizeX)
                    FilePutObject(FileStream, World(y).sizeY)
                    FilePutObject(FileStream, World(y).offsetX)
                    FilePutObject(FileStream, World(y).offsetY)

                    ' Uses the same CByte slot count as Load_World. Map must already hold that
                    ' many entries, which Load_World and WorldEditorInit ensure by resizing it.
                    If CByte(World(y).Files * World(y).Column) > 0 Then
                        ' Each slot writes Num and then Status, which is the order Load_World
                        ' reads them back.
                        For i = 1 To CByte(World(y).Files * World(y).Column)
                            FilePutObject(FileStream, World(y).Map(i).Num)
                            FilePutObject(FileStream, World(y).Map(i).Status)
                        Next
                    End If
                Finally
                    FileClose(FileStream)
                End Try
            Next
        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try

    End Sub

End Module

' Admin panel form: each button either opens a local editor through showEditor or OpenEditor, asks
' the server for one with SendRequestEditor, or sends a numbered task through Send_AdminTask. Most
' server-bound actions first check GetPlayerAccess(MyIndex) and print a chat warning through
' AddText instead of sending. The Load handler fills three combo boxes whose indices are later
' used directly as numbers: shop entries, MyTexture values and EditorEnum values. A UI timer keeps
' the window title and the enabled state of the warp and spawn buttons in step with the text boxes
' and item scroll bar.
Option Explicit On


Imports System.IO
Imports System.Drawing.Imaging

Public Class frmEditor_Admin

    ''' <summary>
    ''' Runs each time the form loads, so every combo box is cleared before it is refilled; without
    ''' the Clear calls, reopening the panel would add duplicate entries.
    ''' </summary>
    Private Sub frmEditor_Admin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reset the form
        scrlSpawnItem.Maximum = 2000
        scrlSpawnItem.Value = 1
        btnAdminWarpMap.Enabled = True

        ' shop list
        cmbShop.Items.Clear()
        ' Entry 0 is "Ninguno"; the shops that follow are listed by number and name, and shops
        ' whose name is empty are skipped.
        cmbShop.Items.Add("Ninguno")
        For a = 1 To 255
            ' Because empty shops are skipped, the position of an entry in the list can differ
            ' from the shop number shown in its text; for example, if shop 1 is empty, "#2: ..."
            ' sits at index 1.
            If Shop(a).Name = "" Then Continue For
            cmbShop.Items.Add(String.Format("#{0}: {1}", a, Shop(a).Name))
        Next

        'cargar los campos para las texturas
        cmbTextureType.Items.Clear()
        ' With "Ninguno" at index 0 and names for values 1 to 33 after it, a SelectedIndex in this
        ' combo equals the MyTexture value it names, and btnReloadTexture_Click relies on that.
        cmbTextureType.Items.Add("Ninguno")
        For a = 1 To 33
            cmbTextureType.Items.Add([Enum].GetName(GetType(MyTexture), a))
        Next

        ' lista de editores
        cmbEditorList.Items.Clear()
        ' Same layout as the texture list: index 0 is "Ninguno", and index i holds the upper-cased
        ' name of EditorEnum value i, so btnOpenEditor_Click can cast the index straight to
        ' EditorEnum.
        cmbEditorList.Items.Add("Ninguno")
        Dim maxVal As Integer = GetEnumMax(Of EditorEnum)()
        For i As Integer = 1 To maxVal
            cmbEditorList.Items.Add(GetNewEnumName(Of EditorEnum)(CUShort(i)).ToUpper)
        Next
    End Sub

    Private Sub btnItemEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnItemEditor.Click
        showEditor(1)
    End Sub

    Private Sub btnResourceEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResourceEditor.Click
        showEditor(5)
    End Sub

    Private Sub cmdQuests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuests.Click
        showEditor(7)
    End Sub

    Private Sub btnProjectilEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProjectilEditor.Click
        showEditor(8)
    End Sub

    Private Sub btnMoral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoral.Click
        ' Access below 4 stops the request and prints a warning in chat; the same guard is
        ' repeated in the other server-request handlers.
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        ' send request
        SendRequestEditor(9)
    End Sub

    Private Sub btnCards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCards.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        ' send request
        SendRequestEditor(11)
    End Sub

    Private Sub cmdCrafting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCrafting.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        ' send request
        SendRequestEditor(13)
    End Sub

    Private Sub cmdMapAnimation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMapAnimation.Click
        showEditor(19)
    End Sub

    Private Sub btnNPCEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNPCEditor.Click
        showEditor(2)
    End Sub

    Private Sub btnShopEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShopEditor.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        ' send request
        SendRequestEditor(4)
    End Sub

    Private Sub btnAnimationEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnimationEditor.Click
        showEditor(6)
    End Sub

    Private Sub btnRespawn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRespawn.Click
        ' Only access exactly 4 passes this check, while the other handlers accept 4 or higher.
        If Not GetPlayerAccess(MyIndex) = 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        SendMapRespawn()
    End Sub

    Private Sub btnMapEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMapEditor.Click
        showEditor(12)
    End Sub

    Private Sub cmdLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLanguage.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        ' The handler only raises the initLanguageEditor flag and opens nothing itself.
        initLanguageEditor = True
    End Sub

    Private Sub cmdMapTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMapTopo.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        SendRequestEditor(14)
    End Sub

    Private Sub cmdGUI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGUI.Click
        showEditor(15)
    End Sub

    Private Sub btnEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEvent.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        SendRequestEditor(20)
    End Sub

    Private Sub btnAdminWarpTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdminWarpTo.Click

        ' The map number must be non-empty, numeric and between 1 and 300 before task 0 is sent;
        ' for example, "301" prints "Invalid map number." and "abc" returns silently.
        If Len(Trim(txtAdminMap.Text)) < 1 Then Exit Sub
        If Not IsNumeric(Trim(txtAdminMap.Text)) Then Exit Sub

        Dim tmpMap As Long
        tmpMap = CLng(Trim(txtAdminMap.Text))

        If tmpMap > 0 And tmpMap <= 300 Then
            Send_AdminTask(0, CInt(tmpMap), "")
        Else
            AddText("Invalid map number.", dfColor, Nothing, False, 0)
        End If

    End Sub

    Private Sub btnAdminWarp2Me_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdminWarp2Me.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        ' A player name is required, and purely numeric text is rejected, so "123" does nothing,
        ' while "Bob" is passed on trimmed.
        If Len(Trim(txtAdminName.Text)) < 1 Then Exit Sub
        If IsNumeric(Trim(txtAdminName.Text)) Then Exit Sub

        WarpToMe(Trim(txtAdminName.Text))
    End Sub

    Private Sub btnAdminWarpMe2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdminWarpMe2.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub

        If Len(Trim(txtAdminName.Text)) < 1 Then Exit Sub
        If IsNumeric(Trim(txtAdminName.Text)) Then Exit Sub

        WarpMeTo(Trim(txtAdminName.Text))
    End Sub


    ''' <summary>
    ''' Shows the selected item number and trimmed name, and allows an amount other than the current
    ''' one only for stackable items.
    ''' </summary>
    Private Sub scrlSpawnItem_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles scrlSpawnItem.Scroll
        lblItemSpawn.Text = "Item: (" & scrlSpawnItem.Value & ") " & Trim(Item(scrlSpawnItem.Value).Name)
        numAmount.Enabled = Item(scrlSpawnItem.Value).Stackable
    End Sub

    Private Sub btnSpawnItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpawnItem.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub
        Dim ItemNum As Integer, ItemAmount As Long
        ItemNum = scrlSpawnItem.Value
        ' A zero amount is raised to 1 on the control itself before sending, so at least one item
        ' is always requested.
        If numAmount.Value = 0 Then numAmount.Value += 1
        ItemAmount = CLng(numAmount.Value)
        SendSpawnItem(ItemNum, ItemAmount)
    End Sub

    Private Sub btnLevelUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLevelUp.Click
        If GetPlayerAccess(MyIndex) < 4 Then AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0) : Exit Sub
        ' Asks for confirmation first; any answer other than Yes leaves the level unchanged.
        If MsgBox("Are you sure you want to increase your level?", vbYesNo) = vbYes Then
            SendRequestLevelUp()
        End If
    End Sub

    Private Sub tmrUI_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUI.Tick
        ' Rewrites the window title with the current player's name on every tick.
        Me.Text = String.Format("{0} - panel by {1}", "DarkStory Online", Player(MyIndex).GetName)

        ' Both player-warp buttons are enabled only when the name box is not empty and the map box
        ' holds numeric text; otherwise both are disabled.
        If Not txtAdminName.Text = Nothing Then
            If IsNumeric(txtAdminMap.Text) Then
                btnAdminWarpMe2.Enabled = True
                btnAdminWarp2Me.Enabled = True
            Else
                btnAdminWarpMe2.Enabled = False
                btnAdminWarp2Me.Enabled = False
            End If
        Else
            btnAdminWarpMe2.Enabled = False
            btnAdminWarp2Me.Enabled = False
        End If

        ' Warp-to-map is enabled only while the map text is numeric; the click handler still
        ' checks the 1 to 300 range.
        btnAdminWarpTo.Enabled = IsNumeric(txtAdminMap.Text)

        ' Spawning stays disabled while the scroll value is 0.
        If scrlSpawnItem.Value > 0 Then
            btnSpawnItem.Enabled = True
        Else
            btnSpawnItem.Enabled = False
        End If


    End Sub

    Private Sub frmEditor_Admin_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Dim shiftDown As Boolean = True

        ' Any key pressed while the form has focus closes the panel, whatever the key is.
        Close()
    End Sub


    Private Sub btnRefreshMap_Click(sender As Object, e As EventArgs) Handles btnRefreshMap.Click
        ' Asks the server for the map section of the admin information.
        SendGetAdminInfo(ADMIN_SWITCH.ADM_MAP)
    End Sub

    Private Sub lstAdminMaps_MouseClick(sender As Object, e As MouseEventArgs)
        ' Only the right button acts; it opens the cmsLines context menu at the cursor's screen
        ' position.
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        Dim mousePos As Point = MousePosition
        cmsLines.Show(New Point(mousePos.X, mousePos.Y))
    End Sub

    Private Sub btnLight_Click(sender As Object, e As EventArgs) Handles btnLight.Click
        showEditor(45)
    End Sub

    Private Sub btnPuzzle_Click(sender As Object, e As EventArgs) Handles btnPuzzle.Click
        showEditor(21)
    End Sub

    Private Sub btnShop_Click(sender As Object, e As EventArgs) Handles btnShop.Click
        ' Sends the combo index as the task value, not the shop number from the entry text: 0 is
        ' "Ninguno", and -1 means nothing is selected.
        Send_AdminTask(1, cmbShop.SelectedIndex, "")
    End Sub

    Private Sub txtFindMap_TextChanged(sender As Object, e As EventArgs) Handles txtFindMap.TextChanged
        ' a is the last valid list index; an empty list gives -1, so the loop does not run.
        Dim a As Integer = lstIndex.Items.Count - 1

        If Len(txtFindMap.Text) > 0 Then
            Dim txtShear As String

            For i = 0 To a
                txtShear = CStr(lstIndex.Items(i))
                ' The search is a case-insensitive substring match, and each match is selected in
                ' turn, so the last matching line stays selected; for example, "cave" with "Cave
                ' 1" and later "Dark Cave" selects "Dark Cave".
                If InStr(txtShear.ToLower, txtFindMap.Text.ToLower) <> 0 Then
                    lstIndex.SelectedItem = txtShear
                End If
            Next
        End If
    End Sub

    Private Sub btnWarp_Click(sender As Object, e As EventArgs) Handles btnWarp.Click
        Dim lstIdx As Integer

        Try
            ' With no selection, SelectedIndex is -1, so lstIdx becomes 0 and the range check
            ' below reports an invalid map rather than sending; list line i stands for map i + 1.
            lstIdx = lstIndex.SelectedIndex + 1
        Catch ex As Exception
            MsgBox("You're not selected a line")
        End Try

        If lstIdx > 0 And lstIdx <= 300 Then
            Send_AdminTask(0, lstIdx, "")
        Else
            AddText("Invalid map number.", dfColor, Nothing, False, 0)
        End If

    End Sub

    Private Sub btnFontEditor_Click(sender As Object, e As EventArgs) Handles btnFontEditor.Click
        showEditor(32)
    End Sub

    Private Sub btnWorld_Click(sender As Object, e As EventArgs) Handles btnWorld.Click
        showEditor(33)
    End Sub

    Private Sub btnSaveLangQuet_Click(sender As Object, e As EventArgs) Handles btnSaveLangQuest.Click
        ' NotAdmin gates the save; when it returns True, nothing is written.
        If NotAdmin() Then Exit Sub
        SaveLangQuest()
    End Sub

    Private Sub btnAdminHeal_Click(sender As Object, e As EventArgs) Handles btnAdminHeal.Click
        ' Heal, kill and mute share the same name rules as the warp handlers, but only the task
        ' code differs: 2, 3 and 6, with 0 as the numeric value.
        If Len(Trim(txtAdminName.Text)) < 1 Then Exit Sub
        If IsNumeric(Trim(txtAdminName.Text)) Then Exit Sub
        Send_AdminTask(2, 0, Trim(txtAdminName.Text))
    End Sub

    Private Sub btnAdminKill_Click(sender As Object, e As EventArgs) Handles btnAdminKill.Click
        If Len(Trim(txtAdminName.Text)) < 1 Then Exit Sub
        If IsNumeric(Trim(txtAdminName.Text)) Then Exit Sub
        Send_AdminTask(3, 0, Trim(txtAdminName.Text))
    End Sub

    Private Sub btnAdminMute_Click(sender As Object, e As EventArgs) Handles btnAdminMute.Click
        If Len(Trim(txtAdminName.Text)) < 1 Then Exit Sub
        If IsNumeric(Trim(txtAdminName.Text)) Then Exit Sub
        Send_AdminTask(6, 0, Trim(txtAdminName.Text))
    End Sub

    Private Sub btnAdminEarthquake_Click(sender As Object, e As EventArgs) Handles btnAdminEarthquake.Click
        ' Task 4 needs no target, so it is sent with a zero value and empty text.
        Send_AdminTask(4, 0, "")
    End Sub

    Private Sub btnAdminWarpMap_Click(sender As Object, e As EventArgs) Handles btnAdminWarpMap.Click
        If Len(Trim(txtAdminMap.Text)) < 1 Then Exit Sub
        If Not IsNumeric(Trim(txtAdminMap.Text)) Then Exit Sub

        Dim tmpMap As Long
        tmpMap = CLng(Trim(txtAdminMap.Text))

        If tmpMap > 0 And tmpMap <= 300 Then
            ' Like warp-to-map, but it sends task 5 and also passes the trimmed position text
            ' along with the map number.
            Send_AdminTask(5, CInt(tmpMap), Trim(txtAdminPos.Text))
        Else
            AddText("Invalid map number.", dfColor, Nothing, False, 0)
        End If
    End Sub

    Private Sub btnAdminTime_Click(sender As Object, e As EventArgs) Handles btnAdminTime.Click
        Send_AdminTask(7, 0, "")
        ' Besides sending task 7, it rebuilds the joystick list for the main game form.
        JOYSTICK.GetJoystickList(frmMainGame)
    End Sub

    Private Sub btnMapReport_Click(sender As Object, e As EventArgs) Handles btnMapReport.Click
        ' Writes the text of language entry 0 as JSON to traduct.json in the application folder,
        ' replacing whatever SaveJSON finds there.
        Dim path As String = GetAppPath() & "\traduct.json"
        SaveJSON(path, Language(0).Text)
    End Sub

    Private Sub btnReloadTexture_Click(sender As Object, e As EventArgs) Handles btnReloadTexture.Click
        Try
            ' Index 0 ("Ninguno") or -1 (no selection) does nothing; otherwise the index is the
            ' MyTexture value, as filled in at load.
            If cmbTextureType.SelectedIndex <= 0 Then Exit Sub

            ' When the new-texture box is ticked, the graphic files for the chosen type are
            ' checked first; index 13 is excluded because its case already checks 13 to 15 itself.
            If chkNewTexture.Checked AndAlso Not cmbTextureType.SelectedIndex = 13 Then CheckGraphicFiles(cmbTextureType.SelectedIndex)

            ' Each case reloads the textures of one type from its own subfolder; cases with an
            ' empty body do nothing, so choosing them has no effect apart from the optional file
            ' check above.
            Select Case cmbTextureType.SelectedIndex
                Case 1
                Case 2
                    InitPlayers()
                Case 3
                Case 4
                    Init_Texture(Tex_Npc, MyTexture.npc, "sprites\sprite_npc\", False, False)
                Case 5
                    Init_Texture(Tex_Demo, MyTexture.demo, "GUI\demo\", False, False)
                Case 6
                    Init_Texture(Tex_Hair, MyTexture.hair, "sprites\sprite_hair\", False, False)
                Case 7
                    Init_Texture(PaperDollGFX, MyTexture.Paperdoll, "sprites\sprite_texture\", False, False)
                Case 8
                    Init_Texture(Tex_Item, MyTexture.item, "icons\", False, False)
                Case 9
                    Init_Texture(Tex_PlayerBackground, MyTexture.PlayerBackground, "playerbackground\", False, False)
                Case 10
                    Init_Texture(Tex_Resources, MyTexture.resource, "resources\", False, False)
                Case 11
                    Init_Texture(AnimationsGFX, MyTexture.animation, "animations\", False, False)
                Case 12
                    Init_Texture(Tex_SpellIcon, MyTexture.spell, "spellicons\", False, False)
                Case 13, 14, 15
                    ' Types 13, 14 and 15 are refreshed together, and the buttons are rebuilt only
                    ' after all three file checks have run.
                    For i = 13 To 15
                        CheckGraphicFiles(i)
                    Next
                    initButtons()
                Case 16
                Case 17
                    Init_Texture(Tex_Target, MyTexture.Target, "target\", False, False)
                Case 18
                    Init_Texture(Tex_Bars, MyTexture.Bar, "bars\", False, False)
                Case 19
                Case 20
                    ' Faces are loaded one file at a time, for indices 1 through the count
                    ' recorded for type 20.
                    For i = 1 To GraphicFiles(20).Max
                        LoadTexture(New Tuple(Of MyTexture, UShort, String)(MyTexture.Faceset, CUShort(i), "sprites\sprite_face\"))
                    Next
                Case 21
                    Init_Texture(Tex_Projectil, MyTexture.Projectil, "projectiles\", False, False)
                Case 22
                Case 23
                'Skip 23 y 24
                Case 24
                Case 25
                    Init_Texture(Tex_MapAnim, MyTexture.MapAnimation, "mapanim\", False, False)
                Case 26
                    Init_Texture(Tex_Parallax, MyTexture.Parallax, "parallax\", False, False)
                Case 27
                    Init_Texture(Tex_Awards, MyTexture.Award, "GUI\awards\", False, False)
                Case 28
                    Init_Texture(Tex_Fonts, MyTexture.Font, "fonts\", False, False)
                Case 29
                    Init_Texture(Tex_Misc, MyTexture.Misc, "misc\", False, False)
                Case 30
                    Init_Texture(Tex_Worldmap, MyTexture.Worldmap, "GUI\worldmap\", False, False)
                Case 31
                    For i = 1 To GraphicFiles(31).Max
                        ' For each mount file index, the same file number is loaded under every
                        ' MyTexture value from mount up to 32 from the mount sprite folder.
                        For ii As MyTexture = MyTexture.mount To CType(32, MyTexture)
                            LoadTexture(New Tuple(Of MyTexture, UShort, String)(ii, CUShort(i), "sprites\sprite_mount\"))
                        Next
                    Next
            End Select
        Catch ex As Exception
            ' Any failure during the reload is caught and reported through GetExceptionInfo, so a
            ' bad texture does not leave the click handler with an unhandled error.
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    Private Sub btnMod_Click(sender As Object, e As EventArgs) Handles btnMod.Click
        frmEditor_Moderation.Show()
        Dim found As String = ""
        ' Collects, separated by spaces, the numbers of items 1 to 2000 whose first UInt16 field
        ' is above 0, and shows them in a message box only if at least one is found.
        For i = 1 To 2000
            If Item(i).UInt16(0) > 0 Then
                found &= i & " "
            End If
        Next
        If found <> "" Then MsgBox(found)
    End Sub

    Private Sub btnRestartUI_Click(sender As Object, e As EventArgs) Handles btnRestartUI.Click
        If NotAdmin() = True Then Exit Sub

        ' Rebuilds the whole GUI, and is refused when NotAdmin returns True.
        InitialiseGUI(True)
        AddText("UI Reloaded!", dfColor)
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        frmEditor_Help.Show()
    End Sub

    Private Sub btnContentGuide_Click(sender As Object, e As EventArgs) Handles btnContentGuide.Click
        OpenEditor(EditorEnum.contentguide)
    End Sub

    Private Sub btnOpenEditor_Click(sender As Object, e As EventArgs) Handles btnOpenEditor.Click
        ' NotValid screens the selected index against the highest EditorEnum value before it is
        ' cast; the "Ninguno" entry sits at index 0.
        If NotValid(cmbEditorList.SelectedIndex, GetEnumMax(Of EditorEnum)()) Then Exit Sub
        OpenEditor(CType(cmbEditorList.SelectedIndex, EditorEnum))
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Editor 10 is opened locally without an access check, as in the other showEditor
        ' handlers.
        showEditor(10)
    End Sub

    Private Sub cmdQuestTalk_Click(sender As Object, e As EventArgs) Handles cmdQuestTalk.Click
        showEditor(17)
    End Sub

    Private Sub cmdCondition_Click(sender As Object, e As EventArgs) Handles cmdCondition.Click
        showEditor(16)
    End Sub

    Private Sub btnSpellEditor_Click(sender As Object, e As EventArgs) Handles btnSpellEditor.Click
        showEditor(3)
    End Sub
End Class

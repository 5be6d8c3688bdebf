' Code-behind for a staff editor form with several tabs. One tab edits quest dialog translations
' per quest index, kept in Local_Translator(StaffEditorIndex), with preview, save, reload and
' export to Spanish or English. Another tab previews NPC sounds. An art tab loads extra PNG
' textures from disk into the item or paperdoll texture arrays and applies one to the player's
' equipped paperdoll. A wiki tab copies an NPC table to the clipboard. The handlers share
' module-level state such as StaffEditorIndex, the translator preview flags and GraphicFiles, and
' TranslationEditorInit or SoundEditorInit refill the controls whenever the selection changes.
Imports System.Text

Public Class frmEditor_Staff
    ''' <summary>
    ''' Holds GraphicFiles(8).Max as it was before the first texture load, so later loads reuse the
    ''' same slots instead of appending again; 0 means nothing has been loaded yet.
    ''' </summary>
    Private ItemTextureMax As Integer
    ''' <summary>
    ''' Same as ItemTextureMax, but for GraphicFiles(7) and PaperDollGFX.
    ''' </summary>
    Private PaperdollTextureMax As Integer

    '-> Translator
    Private Sub cmbLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSelDialog.SelectedIndexChanged
        SetTranslatedDialog(IIf(optEspañol.Checked, MyLanguage.ES, MyLanguage.EN))
    End Sub

    Private Sub btnClearDialog_Click(sender As Object, e As EventArgs) Handles btnClearDialog.Click
        If MsgBox("¿Quieres borrar el texto de esta tarea?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            txtStartDialog.Text = ""
            txtEndDialog.Text = ""
        End If
    End Sub

    Private Sub btnSaveDialog_Click(sender As Object, e As EventArgs) Handles btnSaveDialog.Click
        SaveTranslation(StaffEditorIndex)
        MsgBox("Guardaste el archivo quest" & StaffEditorIndex & ".json con éxito")
    End Sub

    ''' <summary>
    ''' Clicking the start-side preview while already on the start side switches the preview on or
    ''' off. Clicking it from the end side keeps the preview state and only moves it to the start
    ''' side.
    ''' </summary>
    Private Sub btnPreStartDialog_Click(sender As Object, e As EventArgs) Handles btnPreStartDialog.Click
        If Not TranslatorPrevSide Then _
            StaffTranslatorPrev = Not StaffTranslatorPrev
        TranslatorPrevSide = False
    End Sub
    Private Sub btnPreEndDialog_Click(sender As Object, e As EventArgs) Handles btnPreEndDialog.Click
        ' Entry 0 has no end dialog (see txtEndDialog_TextChanged), so end-side preview is refused
        ' for it.
        If cmbSelDialog.SelectedIndex = 0 Then Exit Sub
        If TranslatorPrevSide Then _
            StaffTranslatorPrev = Not StaffTranslatorPrev
        TranslatorPrevSide = True
    End Sub

    Private Sub txtStartDialog_TextChanged(sender As Object, e As EventArgs) Handles txtStartDialog.TextChanged
        ' Entry 0 of cmbSelDialog is the ODialog text, and every other entry n is SDialog(n); the
        ' same combo index selects EDialog in the end box.
        Select Case cmbSelDialog.SelectedIndex
            Case 0
                Local_Translator(StaffEditorIndex).ODialog = txtStartDialog.Text
            Case Else
                Local_Translator(StaffEditorIndex).SDialog(cmbSelDialog.SelectedIndex) = txtStartDialog.Text
        End Select
    End Sub
    Private Sub txtEndDialog_TextChanged(sender As Object, e As EventArgs) Handles txtEndDialog.TextChanged
        If cmbSelDialog.SelectedIndex > 0 Then
            Local_Translator(StaffEditorIndex).EDialog(cmbSelDialog.SelectedIndex) = txtEndDialog.Text
        End If
    End Sub


    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        TranslationEditorInit()
    End Sub

    Private Sub btnReloadDialog_Click(sender As Object, e As EventArgs) Handles btnReloadDialog.Click
        ' Reloading is allowed only once quest<n>.json exists. After confirmation, the file
        ' replaces the in-memory translation and the editor controls are refilled from it.
        If FileExist(GetAppPath() & "\editor\translator\quest" & StaffEditorIndex & ".json") Then
            If MsgBox("La traducción de esta misión se va a sobreescribir si vuelves a cargar el archivo, ¿Estas seguro?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                LoadTranslation(StaffEditorIndex, "")
                TranslationEditorInit()

                MsgBox("Recargaste el archivo quest" & StaffEditorIndex & ".json con éxito")
            End If
        Else
            MsgBox("¡No puedes recargar esta misión porque aun no has creado el archivo quest" & StaffEditorIndex & ".json!")
        End If
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Dim lastindex As Integer = lstIndex.Items.Count - 1
        Dim tmpString As String

        ' Each item containing the search text, case-insensitively, gets selected in turn, so the
        ' last match in the list is the one left selected.
        If Len(txtSearch.Text) > 0 Then
            For p As Integer = 0 To lastindex
                tmpString = lstIndex.Items.Item(p)
                If InStr(tmpString.ToLower, txtSearch.Text.ToLower) Then
                    lstIndex.SelectedItem = tmpString
                End If
            Next
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 0
                ' Each tab is refreshed only when its group box is visible, so switching tabs
                ' reloads the current data into the controls.
                If gpbTranslator.Visible Then TranslationEditorInit()
            Case 1
                If gpbSound.Visible Then SoundEditorInit()
            Case 2

        End Select
    End Sub

    Private Sub btnSoundPlay_Click(sender As Object, e As EventArgs) Handles btnSoundPlay.Click
        ' Index 0 of the sound combo is not played; it is treated as no selection.
        If cmbSoundSel.SelectedIndex > 0 Then
            PlaySound(cmbSoundSel.Items.Item(cmbSoundSel.SelectedIndex))
            SoundPrevAnimation = True
        End If
    End Sub

    Private Sub scrlSoundReload_Click(sender As Object, e As EventArgs) Handles scrlSoundReload.Click
        ReloadSounds()
    End Sub

    Private Sub cmbArtType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbArtType.SelectedIndexChanged
        ' Sprite preview is on for any art type other than the first combo entry.
        If cmbArtType.SelectedIndex > 0 Then
            ArtPrevSprite = True
        Else
            ArtPrevSprite = False
        End If
    End Sub

    Private Sub cmbSoundNpc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSoundNpc.SelectedIndexChanged
        SoundEditorInit()
    End Sub

    Private Sub btnArtTextures_Click(sender As Object, e As EventArgs) Handles btnArtTextures.Click
        Try
            ' Textures are read from editor\art\<type>\1.PNG, 2.PNG and so on, where <type> is the
            ' lowercased combo text.
            Dim path As String = $"{GetAppPath}\editor\art\{cmbArtType.Items(cmbArtType.SelectedIndex).ToString.ToLower}\"
            Dim fileName As String
            Dim tmpStream As IO.MemoryStream
            Dim curLoop As Integer, loopTo As Integer, sName As Integer
            Dim gNum As Integer = 1

            Select Case cmbArtType.Items(cmbArtType.SelectedIndex).ToString.ToLower
                Case "icon"
                    sName = 8

                    ' The first load records the original maximum. Later loads reset Max to it, so
                    ' files land in the same slots again instead of growing the arrays on each
                    ' click.
                    If ItemTextureMax = 0 Then
                        ItemTextureMax = GraphicFiles(sName).Max
                    Else
                        GraphicFiles(sName).Max = ItemTextureMax
                    End If
                Case "paperdoll"
                    sName = 7

                    If PaperdollTextureMax = 0 Then
                        PaperdollTextureMax = GraphicFiles(sName).Max
                    Else
                        GraphicFiles(sName).Max = PaperdollTextureMax
                    End If
                Case Else
                    Exit Sub
            End Select

            ' Counts consecutive numbered files, starting at 1.PNG, and raises Max by one for each
            ' file found. The first missing number stops the count. After the loop gNum is
            ' decremented so it equals the number of files found.
            While FileExist(String.Format("{0}{1}.PNG", path, gNum))
                GraphicFiles(sName).Max += 1
                gNum += 1
            End While
            gNum -= 1

            ' The found files fill the slots just above the original maximum. Example: with Max
            ' 100 and files 1 to 3, Max becomes 103 and loopTo is 101. curLoop is then Max - 100,
            ' so 1.PNG goes to slot 101, 2.PNG to 102 and 3.PNG to 103.
            loopTo = GraphicFiles(sName).Max - gNum + 1
            For Max As Integer = loopTo To GraphicFiles(sName).Max
                curLoop = Max - (GraphicFiles(sName).Max - gNum)
                fileName = $"{path}{curLoop}.PNG"

                Select Case sName
                    Case 8
                        ReDim Preserve Tex_Item(GraphicFiles(sName).Max)
                        Tex_Item(Max) = LoadTextureFromImage(fileName)
                    Case 7
                        ReDim Preserve PaperDollGFX(GraphicFiles(sName).Max)
                        PaperDollGFX(Max) = LoadTextureFromImage(fileName)
                End Select

                ' If LoadTextureFromImage returned Nothing, the PNG is decoded through
                ' System.Drawing, re-encoded into a memory stream and built as an SFML texture
                ' from that stream.
                If (IsNothing(If(sName = 7, PaperDollGFX(Max), Tex_Item(Max)))) Then
                    TempBitmap1 = Image.FromFile(fileName)
                    tmpStream = New IO.MemoryStream()
                    TempBitmap1.Save(tmpStream, System.Drawing.Imaging.ImageFormat.Png)
                    If sName = 7 Then PaperDollGFX(Max) = New SFML.Graphics.Texture(tmpStream) Else Tex_Item(Max) = New SFML.Graphics.Texture(tmpStream)
                    tmpStream.Dispose()
                    TempBitmap1.Dispose()
                End If
            Next

            ' The sprite picker is capped at the new highest slot, so the loaded textures can be
            ' selected.
            numArtSprite.Maximum = GraphicFiles(sName).Max
        Catch ex As Exception
            MsgBox("Error")
        End Try
    End Sub

    Private Sub btnExportEN_Click(sender As Object, e As EventArgs) Handles btnExportEN.Click
        If MsgBox($"¿Quieres exportar el archivo {StaffEditorIndex}_{IIf(optEspañol.Checked, "es", "en")}?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            SaveCacheTranslation(StaffEditorIndex, IIf(optEspañol.Checked, MyLanguage.ES, MyLanguage.EN))
        End If
    End Sub

    Private Sub btnGetStats_Click(sender As Object, e As EventArgs) Handles btnGetStats.Click
        Send_GetStats(dtpFrom.Value, dtpTo.Value)
    End Sub

    Private Sub optEspañol_CheckedChanged(sender As Object, e As EventArgs) Handles optEspañol.CheckedChanged
        If Visible Then
            SetTranslatedDialog(MyLanguage.ES)
        End If
    End Sub

    Private Sub optIngles_CheckedChanged(sender As Object, e As EventArgs) Handles optIngles.CheckedChanged
        If Visible Then
            SetTranslatedDialog(MyLanguage.EN)
        End If
    End Sub

    Private Sub BtnArtApplyPaperdoll_Click(sender As Object, e As EventArgs) Handles btnArtApplyPaperdoll.Click
        ' cmbArtPaperdoll's index is used as the equipment slot; equip.num of 0 means nothing is
        ' equipped there.
        Dim equip As clsItem.InvItemRec = GetPlayerEquip(MyIndex, cmbArtPaperdoll.SelectedIndex)

        If equip.num > 0 Then
            ' Overwrites the texture slot that the equipped item's paperdoll already uses with a
            ' copy of the chosen texture, so the player's own character shows the art. Items with
            ' no paperdoll sprite (0) are left alone.
            If Item(equip.num).Paperdoll.sprite > 0 Then
                PaperDollGFX(Item(equip.num).Paperdoll.sprite) = New SFML.Graphics.Texture(PaperDollGFX(Convert.ToInt32(numArtSprite.Value)))
            End If
        Else
            MsgBox($"¡No tienes equipado un {GetEnumName(cmbArtPaperdoll.SelectedIndex, GetType(Equipment))}!")
        End If

        equip = Nothing
    End Sub

    Private Sub BtnWikiNpcExport_Click(sender As Object, e As EventArgs) Handles btnWikiNpcExport.Click
        Dim sMyString As New StringBuilder
        Dim tmpNpc As Integer

        Try
            ' The combo index maps through SoundNpcList to an NPC. The loop then replaces it with
            ' the lowest index from 1 to 500 whose name matches. If no name matches, tmpNpc keeps
            ' the raw combo index, which NotValid checks next.
            tmpNpc = cmbWikiNpc.SelectedIndex
            For I = 1 To 500
                If Npc(SoundNpcList(tmpNpc)).name = Npc(I).name Then
                    tmpNpc = I
                    Exit For
                End If
            Next

            If NotValid(tmpNpc, 500) Then Exit Sub

            ' Builds a table in wiki markup with two columns. Lines starting with ^ are header
            ' rows, and | separates cells.
            sMyString.Append("{{tablelayout?&colwidth=""200px,200px""&rowsHeaderSource=auto&float=center}}" & vbNewLine)
            sMyString.Append($"^  [[monster_{Npc(tmpNpc).name.ToLower}|{Npc(tmpNpc).name}]]  ^^{vbNewLine}")
            sMyString.Append($"|  {{{{:ico_guard.png|}}}}  ||{vbNewLine}")
            sMyString.Append($"^Info^^{vbNewLine}")
            sMyString.Append($"|**LVL:** {Npc(tmpNpc).int(MyNpcInt._level)}|**TYPE:** {IIf(Npc(tmpNpc).int(MyNpcInt.Magic) > 0, "<wrap danger>PHYSICAL</wrap>", "<wrap danger>PHYSICAL</wrap>")}|{vbNewLine}")
            sMyString.Append($"|**HP:** {Npc(tmpNpc).int(MyNpcInt._hp)}|**SPEED:** {Npc(tmpNpc).int(MyNpcInt._movespeed)}|{vbNewLine}")
            sMyString.Append($"|**EXP:** {Npc(tmpNpc).int(MyNpcInt._exp)}|**AGGRESIVE:** {IIf(Npc(tmpNpc).behaviour = NPC_BEHAVIOUR_ATTACKONSIGHT, "YES", "NO")}|{vbNewLine}")
            sMyString.Append($"^Stats^^{vbNewLine}")
            sMyString.Append($"|**ATK:** {Npc(tmpNpc).int(MyNpcInt.damage)}|**M.ATK:** {Npc(tmpNpc).int(MyNpcInt.Magic)}|{vbNewLine}")
            sMyString.Append($"|**DEF:** {Npc(tmpNpc).int(MyNpcInt.Defense)}|**M.DEF:** {Npc(tmpNpc).int(MyNpcInt.MagicDefense)}|{vbNewLine}")

            sMyString.Append($"^Drops^^{vbNewLine}")

            ' Drops are laid out two per row. The last character decides the case: after a newline
            ' the drop opens a new row with "|x.. |" and no line break. After a "|" the drop
            ' closes the row and adds a newline. Example: three drops give one full row plus one
            ' half row.
            For I = 1 To 16
                If Npc(tmpNpc).DropItem(I) > 0 Then
                    If sMyString.ToString.Chars(sMyString.ToString.Length - 1) = "|" Then
                        sMyString.Append($"x{Npc(tmpNpc).DropItemValue(I)} [[item_{Item(Npc(tmpNpc).DropItem(I)).Name.ToLower}|{Item(Npc(tmpNpc).DropItem(I)).Name}]]|{vbNewLine}")
                    Else
                        sMyString.Append($"|x{Npc(tmpNpc).DropItemValue(I)} [[item_{Item(Npc(tmpNpc).DropItem(I)).Name.ToLower}|{Item(Npc(tmpNpc).DropItem(I)).Name}]]|")
                    End If
                End If
            Next

            ' vbNewLine ends in a line feed (10), so any other last character means a half-filled
            ' row, which is closed here. With zero drops, the Drops header's newline is last and
            ' nothing is added.
            If Asc(sMyString.ToString.Chars(sMyString.ToString.Length - 1)) <> 10 Then sMyString.Append($"|{vbNewLine}")

            If Npc(tmpNpc).int(MyNpcInt.Achievement) > 0 Then
                sMyString.Append($"^Logros^^{vbNewLine}")
                sMyString.Append($"|X|[[achievements|{Awards(Npc(tmpNpc).int(MyNpcInt.Achievement)).Name}]]|")
            End If

            ' The finished text is both placed on the clipboard and shown in a message box. Any
            ' exception is passed to GetExceptionInfo instead of reaching the form.
            Clipboard.SetText(sMyString.ToString)
            MsgBox(sMyString.ToString)

        Catch ex As Exception
            GetExceptionInfo(ex, "", True)
        End Try
    End Sub
End Class

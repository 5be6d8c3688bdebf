' A Windows form edits the shared QuestTalk array in place. Choosing an entry in cmbDialogue sets
' QuestIndex, and scrlTalkText picks the message slot that the two language text boxes and the
' sprite box show. Each change handler writes its control's value straight back into
' QuestTalk(QuestIndex), so edits live in the shared array, not in the form. The save and close
' buttons pass flags to SaveEditorData. The JSON buttons export or import the Lang(1) sprite and
' message for slots 1 to 25 through a per-index file.
Imports Newtonsoft

Public Class frmEditor_QuestTalk
    ''' <summary>
    ''' Only cmbDialogue sets this. Before any selection it is 0, so every handler acts on entry 0.
    ''' </summary>
    Dim QuestIndex As Integer

    ''' <summary>
    ''' This is the shape of each element written to and read from the bubble JSON file.
    ''' </summary>
    Private Structure QuestBubbleRec
        Dim Sprite As Integer
        Dim Text As String
    End Structure

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveEditorData(EDITOR_QUESTTALK, True, False)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        SaveEditorData(EDITOR_QUESTTALK, False, True)
    End Sub

    Private Sub tmrQuestTalk_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrQuestTalk.Tick
        ' Redraws only when the form is shown and in Normal state, so nothing is drawn while it is
        ' minimized or maximized.
        If Visible Then
            If Me.WindowState = FormWindowState.Normal Then
                Call EditorQuest_DrawFace()
            End If
        End If
    End Sub

    Private Sub scrlTalkText_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrlTalkText.Scroll
        ' Setting these controls fires their change handlers, which write the same values back
        ' into the current slot.
        With QuestTalk(QuestIndex).Lang(1)
            txtESTalkText.Text = .Message(scrlTalkText.Value)
            numTalkSprite.Value = .Sprite(scrlTalkText.Value)
        End With

        With QuestTalk(QuestIndex).Lang(2)
            txtENTalkText.Text = .Message(scrlTalkText.Value)
        End With

        lblTalkText.Text = "Text #" & scrlTalkText.Value
    End Sub
    Private Sub numTalkSprite_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numTalkSprite.ValueChanged
        ' The sprite is kept only under Lang(1). Lang(2) holds text alone.
        QuestTalk(QuestIndex).Lang(1).Sprite(scrlTalkText.Value) = Convert.ToInt32(numTalkSprite.Value)
    End Sub

    Private Sub txtTalkText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtESTalkText.TextChanged
        QuestTalk(QuestIndex).Lang(1).Message(scrlTalkText.Value) = Convert.ToString(txtESTalkText.Text)
    End Sub


    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        QuestTalk(QuestIndex).Name = Convert.ToString(txtName.Text)
    End Sub

    Private Sub btnSaveClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveClose.Click
        SaveEditorData(EDITOR_QUESTTALK, True, True)
    End Sub

    Private Sub btnSaveJSON_Click(sender As Object, e As EventArgs) Handles btnSaveJSON.Click
        ' Bounds 0 to 25 give 26 elements. Element 0 is never filled, so the file holds 26 entries
        ' and the first is left at its defaults.
        Dim MyArray(25) As QuestBubbleRec
        Dim i As Integer

        For i = 1 To 25
            MyArray(i).Sprite = QuestTalk(QuestIndex).Lang(1).Sprite(i)
            MyArray(i).Text = QuestTalk(QuestIndex).Lang(1).Message(i)
        Next

        SaveJSON(GetAppPath() & "\editor\translator\bubble\bubble" & QuestIndex & ".json", MyArray)
    End Sub

    Private Sub btnReadJSON_Click(sender As Object, e As EventArgs) Handles btnReadJSON.Click
        Dim MyArray(25) As QuestBubbleRec
        MyArray = LoadJSON(Of QuestBubbleRec())(GetAppPath() & "\editor\translator\bubble\bubble" & QuestIndex & ".json")

        ' Returning Nothing leaves the entry untouched. Otherwise the loop reads indexes 1 to 25,
        ' so the file must hold at least 26 elements.
        If IsNothing(MyArray) Then Exit Sub

        Dim i As Integer
        ' Paste data
        For i = 1 To 25
            QuestTalk(QuestIndex).Lang(1).Sprite(i) = MyArray(i).Sprite
            QuestTalk(QuestIndex).Lang(1).Message(i) = MyArray(i).Text
        Next

        ' Refreshes the text boxes and sprite from the pasted data at the current slot.
        scrlTalkText_Scroll(sender, e)

    End Sub

    Private Sub txtENTalkText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtENTalkText.TextChanged
        QuestTalk(QuestIndex).Lang(2).Message(scrlTalkText.Value) = Convert.ToString(txtENTalkText.Text)
    End Sub

    Private Sub cmbDialogue_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDialogue.SelectedIndexChanged
        ' we haven't selected anything
        If cmbDialogue.SelectedIndex < 0 Then
            Exit Sub
        End If

        ' get the talk selected
        QuestIndex = cmbDialogue.SelectedIndex

        fraLanguage.Text = "Language("

        With QuestTalk(QuestIndex)
            txtName.Text = .Name

            ' The scroll position is kept across entries. For example, if slot 3 was showing, slot
            ' 3 of the newly chosen entry is shown.
            txtESTalkText.Text = .Lang(1).Message(scrlTalkText.Value)
            numTalkSprite.Value = .Lang(1).Sprite(scrlTalkText.Value)

            txtENTalkText.Text = .Lang(2).Message(scrlTalkText.Value)
        End With

    End Sub
End Class

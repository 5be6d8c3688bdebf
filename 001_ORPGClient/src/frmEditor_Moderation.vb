' Staff moderation window. Buttons send moderation requests through Send_Button with a sub-action
' code: 0 fetches reports, 1 deletes the selected report and 2 fetches OX questions. Choosing a
' list entry shows its text in a message box. After each request, DestroyGame runs if the local
' player's access is zero. cmbAction's index sets up the amount field and also chooses the task in
' btnDoAction, so the two Select Case blocks must stay aligned.
Imports ORPGClient.modEnumerations
Imports ORPGClient.modGlobals
Imports ORPGClient.modGeneral
Imports ORPGClient.modClientTCP
Imports ORPGClient.modTypes
Imports ORPGClient.modStaff
Imports ORPGClient.modDataBase

Public Class frmEditor_Moderation

    Private Sub btnGetReportList_Click(sender As Object, e As EventArgs) Handles btnGetReportList.Click
        Send_Button(UIEnum.MODERATION, 0, 0, Nothing, 0)
        If GetPlayerAccess(MyIndex) = 0 Then
            DestroyGame()
        End If
    End Sub
    Private Sub lstReportList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstReportList.SelectedIndexChanged
        If lstReportList.SelectedIndex >= 0 Then
            MsgBox(ReportedList(lstReportList.SelectedIndex))
        End If
    End Sub
    Private Sub BtnDeleteReport_Click(sender As Object, e As EventArgs) Handles btnDeleteReport.Click
        Send_Button(UIEnum.MODERATION, 1, lstReportList.SelectedIndex, Nothing, 0)
        If GetPlayerAccess(MyIndex) = 0 Then
            DestroyGame()
        End If
    End Sub
    Private Sub BtnGetOX_Click(sender As Object, e As EventArgs) Handles btnGetOX.Click
        Send_Button(UIEnum.MODERATION, 2, 0, Nothing, 0)
        If GetPlayerAccess(MyIndex) = 0 Then
            DestroyGame()
        End If
    End Sub
    Private Sub LstOXList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstOXList.SelectedIndexChanged
        If lstOXList.SelectedIndex >= 0 Then
            ' OXQuestion is read one-based, so list row 0 shows OXQuestion(1), while ReportedList
            ' is read zero-based.
            MsgBox(OXQuestion(lstOXList.SelectedIndex + 1))
        End If
    End Sub

    Private Sub cmbAction_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAction.SelectedIndexChanged
        ' Only actions 2 to 4 take an amount. Case Else disables the field again, including when
        ' SelectedIndex is -1.
        numAmount.Enabled = True
        Select Case cmbAction.SelectedIndex
            Case 2
                txtValor.Text = "Horas"
            Case 3
                txtValor.Text = "Minutos"
            Case 4
                txtValor.Text = "Ranura"
            Case Else
                numAmount.Enabled = False
                txtValor.Text = "Valor"
        End Select
    End Sub

    Private Sub btnDoAction_Click(sender As Object, e As EventArgs) Handles btnDoAction.Click
        ' Answering No returns before anything is sent.
        If MsgBox("¿Estás seguro de realizar esta acción?", vbYesNo) = vbNo Then Exit Sub

        Select Case cmbAction.SelectedIndex
            Case 0
                Send_AdminTask(ADMINTASK.GoTo, 0, txtPlayerName.Text)
            Case 1
                Send_AdminTask(ADMINTASK.Bring, 0, txtPlayerName.Text)
            Case 2
                ' CInt rounds numAmount's Decimal value. Actions 0 and 1 always send 0 instead.
                Send_AdminTask(ADMINTASK.JAIL, CInt(numAmount.Value), txtPlayerName.Text)
            Case 3
                Send_AdminTask(ADMINTASK.MUTE, CInt(numAmount.Value), txtPlayerName.Text)
            Case 4
                Send_AdminTask(ADMINTASK.remove_Item, CInt(numAmount.Value), txtPlayerName.Text)
        End Select
    End Sub
End Class

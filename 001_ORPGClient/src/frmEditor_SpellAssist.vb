' Editor form whose exit button closes the window, disposes it and sets it hidden.
Partial Public Class frmEditor_SpellAssist
    Inherits System.Windows.Forms.Form

    Private Sub exitbtn_Click(sender As Object, e As EventArgs) Handles exitbtn.Click
        Close()
        Dispose()
        Visible = False
    End Sub
End Class

Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ORPGClient.frmLoad
        End Sub
    End Class
End Namespace

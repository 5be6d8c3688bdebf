Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Launcher.frmMain
        End Sub
    End Class
End Namespace

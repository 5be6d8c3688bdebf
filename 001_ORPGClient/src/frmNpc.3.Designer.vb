Partial Class frmNpc
    Inherits System.Windows.Forms.Form

End Class

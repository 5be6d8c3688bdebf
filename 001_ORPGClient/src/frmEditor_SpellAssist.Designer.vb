<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_SpellAssist
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.exitbtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'exitbtn
        '
        Me.exitbtn.Location = New System.Drawing.Point(12, 12)
        Me.exitbtn.Name = "exitbtn"
        Me.exitbtn.Size = New System.Drawing.Size(75, 23)
        Me.exitbtn.Text = "Exit"
        '
        'frmEditor_SpellAssist
        '
        Me.ClientSize = New System.Drawing.Size(284, 61)
        Me.Controls.Add(Me.exitbtn)
        Me.Name = "frmEditor_SpellAssist"
        Me.Text = "frmEditor_SpellAssist"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents exitbtn As System.Windows.Forms.Button
End Class

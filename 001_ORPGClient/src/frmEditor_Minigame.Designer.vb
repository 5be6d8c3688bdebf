<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Minigame
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbMinigame = New System.Windows.Forms.ComboBox()
        Me.fraMapTopo = New System.Windows.Forms.GroupBox()
        Me.cmbSubCategory = New System.Windows.Forms.ComboBox()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.cmbMinigameType = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.fraMapTopo.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbMinigame
        '
        Me.cmbMinigame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMinigame.FormattingEnabled = True
        Me.cmbMinigame.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbMinigame.Location = New System.Drawing.Point(6, 45)
        Me.cmbMinigame.Name = "cmbMinigame"
        Me.cmbMinigame.Size = New System.Drawing.Size(288, 21)
        Me.cmbMinigame.TabIndex = 78
        '
        'fraMapTopo
        '
        Me.fraMapTopo.Controls.Add(Me.cmbSubCategory)
        Me.fraMapTopo.Controls.Add(Me.cmbCategory)
        Me.fraMapTopo.Controls.Add(Me.cmbMinigameType)
        Me.fraMapTopo.Controls.Add(Me.cmbMinigame)
        Me.fraMapTopo.Location = New System.Drawing.Point(12, 12)
        Me.fraMapTopo.Name = "fraMapTopo"
        Me.fraMapTopo.Size = New System.Drawing.Size(303, 139)
        Me.fraMapTopo.TabIndex = 79
        Me.fraMapTopo.TabStop = False
        Me.fraMapTopo.Text = "Slot: 0"
        '
        'cmbSubCategory
        '
        Me.cmbSubCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubCategory.FormattingEnabled = True
        Me.cmbSubCategory.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbSubCategory.Location = New System.Drawing.Point(6, 99)
        Me.cmbSubCategory.Name = "cmbSubCategory"
        Me.cmbSubCategory.Size = New System.Drawing.Size(288, 21)
        Me.cmbSubCategory.TabIndex = 81
        '
        'cmbCategory
        '
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbCategory.Location = New System.Drawing.Point(6, 72)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(288, 21)
        Me.cmbCategory.TabIndex = 80
        '
        'cmbMinigameType
        '
        Me.cmbMinigameType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMinigameType.FormattingEnabled = True
        Me.cmbMinigameType.Items.AddRange(New Object() {"co-op", "dungeon", "versus"})
        Me.cmbMinigameType.Location = New System.Drawing.Point(6, 18)
        Me.cmbMinigameType.Name = "cmbMinigameType"
        Me.cmbMinigameType.Size = New System.Drawing.Size(288, 21)
        Me.cmbMinigameType.TabIndex = 78
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 157)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(139, 35)
        Me.btnSave.TabIndex = 80
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(176, 157)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(139, 35)
        Me.btnCancel.TabIndex = 81
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmEditor_Minigame
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(323, 204)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.fraMapTopo)
        Me.Name = "frmEditor_Minigame"
        Me.Text = "frmEditor_Minigames"
        Me.fraMapTopo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbMinigame As System.Windows.Forms.ComboBox
    Friend WithEvents fraMapTopo As System.Windows.Forms.GroupBox
    Friend WithEvents cmbMinigameType As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbSubCategory As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
End Class

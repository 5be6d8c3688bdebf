<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_QuestTalk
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
        Me.components = New System.ComponentModel.Container()
        Me.tmrQuestTalk = New System.Windows.Forms.Timer(Me.components)
        Me.picFace = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtENTalkText = New System.Windows.Forms.TextBox()
        Me.lblTalkText = New System.Windows.Forms.Label()
        Me.scrlTalkText = New System.Windows.Forms.HScrollBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.numTalkSprite = New System.Windows.Forms.NumericUpDown()
        Me.txtESTalkText = New System.Windows.Forms.TextBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.btnSaveClose = New System.Windows.Forms.Button()
        Me.btnSaveJSON = New System.Windows.Forms.Button()
        Me.btnReadJSON = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmbDialogue = New System.Windows.Forms.ComboBox()
        Me.fraLanguage = New System.Windows.Forms.GroupBox()
        CType(Me.picFace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numTalkSprite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraLanguage.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrQuestTalk
        '
        Me.tmrQuestTalk.Enabled = True
        '
        'picFace
        '
        Me.picFace.BackColor = System.Drawing.Color.Black
        Me.picFace.Location = New System.Drawing.Point(647, 19)
        Me.picFace.Name = "picFace"
        Me.picFace.Size = New System.Drawing.Size(420, 366)
        Me.picFace.TabIndex = 77
        Me.picFace.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtENTalkText)
        Me.GroupBox1.Controls.Add(Me.lblTalkText)
        Me.GroupBox1.Controls.Add(Me.scrlTalkText)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.numTalkSprite)
        Me.GroupBox1.Controls.Add(Me.txtESTalkText)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 72)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(635, 261)
        Me.GroupBox1.TabIndex = 83
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Text Editor"
        '
        'txtENTalkText
        '
        Me.txtENTalkText.Location = New System.Drawing.Point(6, 151)
        Me.txtENTalkText.Multiline = True
        Me.txtENTalkText.Name = "txtENTalkText"
        Me.txtENTalkText.Size = New System.Drawing.Size(623, 102)
        Me.txtENTalkText.TabIndex = 87
        '
        'lblTalkText
        '
        Me.lblTalkText.AutoSize = True
        Me.lblTalkText.Location = New System.Drawing.Point(406, 23)
        Me.lblTalkText.Name = "lblTalkText"
        Me.lblTalkText.Size = New System.Drawing.Size(40, 13)
        Me.lblTalkText.TabIndex = 86
        Me.lblTalkText.Text = "Text: 1"
        '
        'scrlTalkText
        '
        Me.scrlTalkText.LargeChange = 1
        Me.scrlTalkText.Location = New System.Drawing.Point(449, 20)
        Me.scrlTalkText.Maximum = 25
        Me.scrlTalkText.Minimum = 1
        Me.scrlTalkText.Name = "scrlTalkText"
        Me.scrlTalkText.Size = New System.Drawing.Size(180, 20)
        Me.scrlTalkText.TabIndex = 85
        Me.scrlTalkText.Value = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 82
        Me.Label5.Text = "Face:"
        '
        'numTalkSprite
        '
        Me.numTalkSprite.Location = New System.Drawing.Point(43, 19)
        Me.numTalkSprite.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numTalkSprite.Name = "numTalkSprite"
        Me.numTalkSprite.Size = New System.Drawing.Size(120, 20)
        Me.numTalkSprite.TabIndex = 81
        '
        'txtESTalkText
        '
        Me.txtESTalkText.Location = New System.Drawing.Point(6, 43)
        Me.txtESTalkText.Multiline = True
        Me.txtESTalkText.Name = "txtESTalkText"
        Me.txtESTalkText.Size = New System.Drawing.Size(623, 102)
        Me.txtESTalkText.TabIndex = 74
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(6, 338)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(163, 47)
        Me.cmdSave.TabIndex = 68
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(344, 338)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(163, 47)
        Me.cmdClose.TabIndex = 67
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'btnSaveClose
        '
        Me.btnSaveClose.Location = New System.Drawing.Point(175, 338)
        Me.btnSaveClose.Name = "btnSaveClose"
        Me.btnSaveClose.Size = New System.Drawing.Size(163, 47)
        Me.btnSaveClose.TabIndex = 85
        Me.btnSaveClose.Text = "Save and Close"
        Me.btnSaveClose.UseVisualStyleBackColor = True
        '
        'btnSaveJSON
        '
        Me.btnSaveJSON.Location = New System.Drawing.Point(379, 19)
        Me.btnSaveJSON.Name = "btnSaveJSON"
        Me.btnSaveJSON.Size = New System.Drawing.Size(128, 47)
        Me.btnSaveJSON.TabIndex = 87
        Me.btnSaveJSON.Text = "JSON Serializar"
        Me.btnSaveJSON.UseVisualStyleBackColor = True
        '
        'btnReadJSON
        '
        Me.btnReadJSON.Location = New System.Drawing.Point(507, 19)
        Me.btnReadJSON.Name = "btnReadJSON"
        Me.btnReadJSON.Size = New System.Drawing.Size(128, 47)
        Me.btnReadJSON.TabIndex = 88
        Me.btnReadJSON.Text = "Read JSON"
        Me.btnReadJSON.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(6, 46)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(367, 20)
        Me.txtName.TabIndex = 67
        '
        'cmbDialogue
        '
        Me.cmbDialogue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDialogue.FormattingEnabled = True
        Me.cmbDialogue.Location = New System.Drawing.Point(6, 19)
        Me.cmbDialogue.Name = "cmbDialogue"
        Me.cmbDialogue.Size = New System.Drawing.Size(367, 21)
        Me.cmbDialogue.TabIndex = 68
        '
        'fraLanguage
        '
        Me.fraLanguage.Controls.Add(Me.btnReadJSON)
        Me.fraLanguage.Controls.Add(Me.btnSaveJSON)
        Me.fraLanguage.Controls.Add(Me.GroupBox1)
        Me.fraLanguage.Controls.Add(Me.cmbDialogue)
        Me.fraLanguage.Controls.Add(Me.btnSaveClose)
        Me.fraLanguage.Controls.Add(Me.txtName)
        Me.fraLanguage.Controls.Add(Me.cmdClose)
        Me.fraLanguage.Controls.Add(Me.picFace)
        Me.fraLanguage.Controls.Add(Me.cmdSave)
        Me.fraLanguage.Location = New System.Drawing.Point(10, 8)
        Me.fraLanguage.Name = "fraLanguage"
        Me.fraLanguage.Size = New System.Drawing.Size(1076, 392)
        Me.fraLanguage.TabIndex = 66
        Me.fraLanguage.TabStop = False
        Me.fraLanguage.Text = "Language: None"
        '
        'frmEditor_QuestTalk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1098, 410)
        Me.Controls.Add(Me.fraLanguage)
        Me.Name = "frmEditor_QuestTalk"
        Me.Text = "frmEditor_QuestTalk"
        CType(Me.picFace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numTalkSprite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraLanguage.ResumeLayout(False)
        Me.fraLanguage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrQuestTalk As Timer
    Friend WithEvents picFace As PictureBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtENTalkText As TextBox
    Friend WithEvents lblTalkText As Label
    Friend WithEvents scrlTalkText As HScrollBar
    Friend WithEvents Label5 As Label
    Friend WithEvents numTalkSprite As NumericUpDown
    Friend WithEvents txtESTalkText As TextBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents btnSaveClose As Button
    Friend WithEvents btnSaveJSON As Button
    Friend WithEvents btnReadJSON As Button
    Friend WithEvents txtName As TextBox
    Friend WithEvents cmbDialogue As ComboBox
    Friend WithEvents fraLanguage As GroupBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResource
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
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.txtMessage2 = New System.Windows.Forms.TextBox()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.picNormalpic = New System.Windows.Forms.PictureBox()
        Me.scrlNormalPic = New System.Windows.Forms.HScrollBar()
        Me.picExhaustedPic = New System.Windows.Forms.PictureBox()
        Me.scrlExhaustedPic = New System.Windows.Forms.HScrollBar()
        Me.chkNormalAnim = New System.Windows.Forms.CheckBox()
        Me.chkNormalRandom = New System.Windows.Forms.CheckBox()
        Me.cmbAchievements = New System.Windows.Forms.ComboBox()
        Me.numManaCost = New System.Windows.Forms.NumericUpDown()
        Me.numExp = New System.Windows.Forms.NumericUpDown()
        Me.numLevelReq = New System.Windows.Forms.NumericUpDown()
        Me.cmbLighting = New System.Windows.Forms.ComboBox()
        Me.cmbToolType = New System.Windows.Forms.ComboBox()
        Me.cmbToolRequired = New System.Windows.Forms.ComboBox()
        Me.scrlHealth = New System.Windows.Forms.HScrollBar()
        Me.scrlRespawn = New System.Windows.Forms.HScrollBar()
        Me.scrlAnimation = New System.Windows.Forms.HScrollBar()
        Me.chkActiveReward = New System.Windows.Forms.CheckBox()
        Me.scrlSelectItem = New System.Windows.Forms.HScrollBar()
        Me.scrlItemReward = New System.Windows.Forms.HScrollBar()
        Me.scrlItemVal = New System.Windows.Forms.HScrollBar()
        Me.numItemLuck = New System.Windows.Forms.NumericUpDown()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.picNormalpic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picExhaustedPic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numManaCost, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelReq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numItemLuck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(200, 472)
        Me.lstIndex.TabIndex = 0
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(220, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(200, 20)
        Me.txtName.TabIndex = 1
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(220, 38)
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(200, 20)
        Me.txtMessage.TabIndex = 2
        '
        'txtMessage2
        '
        Me.txtMessage2.Location = New System.Drawing.Point(220, 64)
        Me.txtMessage2.Name = "txtMessage2"
        Me.txtMessage2.Size = New System.Drawing.Size(200, 20)
        Me.txtMessage2.TabIndex = 3
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Items.AddRange(New Object() {"None", "Woodcutting", "Mine", "Fishing", "Grass"})
        Me.cmbType.Location = New System.Drawing.Point(220, 90)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(200, 21)
        Me.cmbType.TabIndex = 4
        '
        'picNormalpic
        '
        Me.picNormalpic.BackColor = System.Drawing.Color.Black
        Me.picNormalpic.TabStop = False
        Me.picNormalpic.Location = New System.Drawing.Point(220, 117)
        Me.picNormalpic.Name = "picNormalpic"
        Me.picNormalpic.Size = New System.Drawing.Size(64, 64)
        Me.picNormalpic.TabIndex = 5
        '
        'scrlNormalPic
        '
        Me.scrlNormalPic.LargeChange = 1
        Me.scrlNormalPic.Maximum = 255
        Me.scrlNormalPic.Location = New System.Drawing.Point(220, 187)
        Me.scrlNormalPic.Name = "scrlNormalPic"
        Me.scrlNormalPic.Size = New System.Drawing.Size(200, 17)
        Me.scrlNormalPic.TabIndex = 6
        '
        'picExhaustedPic
        '
        Me.picExhaustedPic.BackColor = System.Drawing.Color.Black
        Me.picExhaustedPic.TabStop = False
        Me.picExhaustedPic.Location = New System.Drawing.Point(220, 210)
        Me.picExhaustedPic.Name = "picExhaustedPic"
        Me.picExhaustedPic.Size = New System.Drawing.Size(64, 64)
        Me.picExhaustedPic.TabIndex = 7
        '
        'scrlExhaustedPic
        '
        Me.scrlExhaustedPic.LargeChange = 1
        Me.scrlExhaustedPic.Maximum = 255
        Me.scrlExhaustedPic.Location = New System.Drawing.Point(220, 280)
        Me.scrlExhaustedPic.Name = "scrlExhaustedPic"
        Me.scrlExhaustedPic.Size = New System.Drawing.Size(200, 17)
        Me.scrlExhaustedPic.TabIndex = 8
        '
        'chkNormalAnim
        '
        Me.chkNormalAnim.AutoSize = True
        Me.chkNormalAnim.Text = "Normal Anim"
        Me.chkNormalAnim.UseVisualStyleBackColor = True
        Me.chkNormalAnim.Location = New System.Drawing.Point(220, 303)
        Me.chkNormalAnim.Name = "chkNormalAnim"
        Me.chkNormalAnim.Size = New System.Drawing.Size(200, 17)
        Me.chkNormalAnim.TabIndex = 9
        '
        'chkNormalRandom
        '
        Me.chkNormalRandom.AutoSize = True
        Me.chkNormalRandom.Text = "Normal Random"
        Me.chkNormalRandom.UseVisualStyleBackColor = True
        Me.chkNormalRandom.Location = New System.Drawing.Point(220, 326)
        Me.chkNormalRandom.Name = "chkNormalRandom"
        Me.chkNormalRandom.Size = New System.Drawing.Size(200, 17)
        Me.chkNormalRandom.TabIndex = 10
        '
        'cmbAchievements
        '
        Me.cmbAchievements.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAchievements.FormattingEnabled = True
        Me.cmbAchievements.Location = New System.Drawing.Point(220, 349)
        Me.cmbAchievements.Name = "cmbAchievements"
        Me.cmbAchievements.Size = New System.Drawing.Size(200, 21)
        Me.cmbAchievements.TabIndex = 11
        '
        'numManaCost
        '
        Me.numManaCost.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numManaCost.Location = New System.Drawing.Point(220, 376)
        Me.numManaCost.Name = "numManaCost"
        Me.numManaCost.Size = New System.Drawing.Size(200, 20)
        Me.numManaCost.TabIndex = 12
        '
        'numExp
        '
        Me.numExp.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.numExp.Location = New System.Drawing.Point(220, 402)
        Me.numExp.Name = "numExp"
        Me.numExp.Size = New System.Drawing.Size(200, 20)
        Me.numExp.TabIndex = 13
        '
        'numLevelReq
        '
        Me.numLevelReq.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numLevelReq.Location = New System.Drawing.Point(428, 12)
        Me.numLevelReq.Name = "numLevelReq"
        Me.numLevelReq.Size = New System.Drawing.Size(200, 20)
        Me.numLevelReq.TabIndex = 14
        '
        'cmbLighting
        '
        Me.cmbLighting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLighting.FormattingEnabled = True
        Me.cmbLighting.Location = New System.Drawing.Point(428, 38)
        Me.cmbLighting.Name = "cmbLighting"
        Me.cmbLighting.Size = New System.Drawing.Size(200, 21)
        Me.cmbLighting.TabIndex = 15
        '
        'cmbToolType
        '
        Me.cmbToolType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToolType.FormattingEnabled = True
        Me.cmbToolType.Items.AddRange(New Object() {"none", "sword", "bow", "staff", "rod", "hatchet", "pickaxe", "daggers"})
        Me.cmbToolType.Location = New System.Drawing.Point(428, 65)
        Me.cmbToolType.Name = "cmbToolType"
        Me.cmbToolType.Size = New System.Drawing.Size(200, 21)
        Me.cmbToolType.TabIndex = 16
        '
        'cmbToolRequired
        '
        Me.cmbToolRequired.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToolRequired.FormattingEnabled = True
        Me.cmbToolRequired.Location = New System.Drawing.Point(428, 92)
        Me.cmbToolRequired.Name = "cmbToolRequired"
        Me.cmbToolRequired.Size = New System.Drawing.Size(200, 21)
        Me.cmbToolRequired.TabIndex = 17
        '
        'scrlHealth
        '
        Me.scrlHealth.LargeChange = 1
        Me.scrlHealth.Maximum = 65535
        Me.scrlHealth.Location = New System.Drawing.Point(428, 119)
        Me.scrlHealth.Name = "scrlHealth"
        Me.scrlHealth.Size = New System.Drawing.Size(200, 17)
        Me.scrlHealth.TabIndex = 18
        '
        'scrlRespawn
        '
        Me.scrlRespawn.LargeChange = 1
        Me.scrlRespawn.Maximum = 3600000
        Me.scrlRespawn.Location = New System.Drawing.Point(428, 142)
        Me.scrlRespawn.Name = "scrlRespawn"
        Me.scrlRespawn.Size = New System.Drawing.Size(200, 17)
        Me.scrlRespawn.TabIndex = 19
        '
        'scrlAnimation
        '
        Me.scrlAnimation.LargeChange = 1
        Me.scrlAnimation.Maximum = 255
        Me.scrlAnimation.Location = New System.Drawing.Point(428, 165)
        Me.scrlAnimation.Name = "scrlAnimation"
        Me.scrlAnimation.Size = New System.Drawing.Size(200, 17)
        Me.scrlAnimation.TabIndex = 20
        '
        'chkActiveReward
        '
        Me.chkActiveReward.AutoSize = True
        Me.chkActiveReward.Text = "Active Reward"
        Me.chkActiveReward.UseVisualStyleBackColor = True
        Me.chkActiveReward.Location = New System.Drawing.Point(428, 188)
        Me.chkActiveReward.Name = "chkActiveReward"
        Me.chkActiveReward.Size = New System.Drawing.Size(200, 17)
        Me.chkActiveReward.TabIndex = 21
        '
        'scrlSelectItem
        '
        Me.scrlSelectItem.LargeChange = 1
        ' Mono raises ValueChanged when Minimum passes Value; .NET moves the value silently.
        RemoveHandler Me.scrlSelectItem.ValueChanged, AddressOf scrlSelectItem_ValueChanged
        Me.scrlSelectItem.Minimum = 1
        AddHandler Me.scrlSelectItem.ValueChanged, AddressOf scrlSelectItem_ValueChanged
        Me.scrlSelectItem.Maximum = 10
        Me.scrlSelectItem.Value = 1
        Me.scrlSelectItem.Location = New System.Drawing.Point(428, 211)
        Me.scrlSelectItem.Name = "scrlSelectItem"
        Me.scrlSelectItem.Size = New System.Drawing.Size(200, 17)
        Me.scrlSelectItem.TabIndex = 22
        '
        'scrlItemReward
        '
        Me.scrlItemReward.LargeChange = 1
        Me.scrlItemReward.Maximum = 2000
        Me.scrlItemReward.Location = New System.Drawing.Point(428, 234)
        Me.scrlItemReward.Name = "scrlItemReward"
        Me.scrlItemReward.Size = New System.Drawing.Size(200, 17)
        Me.scrlItemReward.TabIndex = 23
        '
        'scrlItemVal
        '
        Me.scrlItemVal.LargeChange = 1
        Me.scrlItemVal.Maximum = 65535
        Me.scrlItemVal.Location = New System.Drawing.Point(428, 257)
        Me.scrlItemVal.Name = "scrlItemVal"
        Me.scrlItemVal.Size = New System.Drawing.Size(200, 17)
        Me.scrlItemVal.TabIndex = 24
        '
        'numItemLuck
        '
        Me.numItemLuck.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.numItemLuck.Location = New System.Drawing.Point(428, 280)
        Me.numItemLuck.Name = "numItemLuck"
        Me.numItemLuck.Size = New System.Drawing.Size(200, 20)
        Me.numItemLuck.TabIndex = 25
        '
        'cmdSave
        '
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        Me.cmdSave.Location = New System.Drawing.Point(428, 444)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(96, 40)
        Me.cmdSave.TabIndex = 26
        '
        'cmdClose
        '
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        Me.cmdClose.Location = New System.Drawing.Point(532, 444)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(96, 40)
        Me.cmdClose.TabIndex = 27
        '
        'frmResource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 496)
        Me.Controls.Add(Me.lstIndex)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.txtMessage2)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.picNormalpic)
        Me.Controls.Add(Me.scrlNormalPic)
        Me.Controls.Add(Me.picExhaustedPic)
        Me.Controls.Add(Me.scrlExhaustedPic)
        Me.Controls.Add(Me.chkNormalAnim)
        Me.Controls.Add(Me.chkNormalRandom)
        Me.Controls.Add(Me.cmbAchievements)
        Me.Controls.Add(Me.numManaCost)
        Me.Controls.Add(Me.numExp)
        Me.Controls.Add(Me.numLevelReq)
        Me.Controls.Add(Me.cmbLighting)
        Me.Controls.Add(Me.cmbToolType)
        Me.Controls.Add(Me.cmbToolRequired)
        Me.Controls.Add(Me.scrlHealth)
        Me.Controls.Add(Me.scrlRespawn)
        Me.Controls.Add(Me.scrlAnimation)
        Me.Controls.Add(Me.chkActiveReward)
        Me.Controls.Add(Me.scrlSelectItem)
        Me.Controls.Add(Me.scrlItemReward)
        Me.Controls.Add(Me.scrlItemVal)
        Me.Controls.Add(Me.numItemLuck)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmResource"
        Me.Text = "frmEditor_Resource"
        CType(Me.picNormalpic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picExhaustedPic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numManaCost, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelReq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numItemLuck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents txtMessage As TextBox
    Friend WithEvents txtMessage2 As TextBox
    Friend WithEvents cmbType As ComboBox
    Friend WithEvents picNormalpic As PictureBox
    Friend WithEvents scrlNormalPic As HScrollBar
    Friend WithEvents picExhaustedPic As PictureBox
    Friend WithEvents scrlExhaustedPic As HScrollBar
    Friend WithEvents chkNormalAnim As CheckBox
    Friend WithEvents chkNormalRandom As CheckBox
    Friend WithEvents cmbAchievements As ComboBox
    Friend WithEvents numManaCost As NumericUpDown
    Friend WithEvents numExp As NumericUpDown
    Friend WithEvents numLevelReq As NumericUpDown
    Friend WithEvents cmbLighting As ComboBox
    Friend WithEvents cmbToolType As ComboBox
    Friend WithEvents cmbToolRequired As ComboBox
    Friend WithEvents scrlHealth As HScrollBar
    Friend WithEvents scrlRespawn As HScrollBar
    Friend WithEvents scrlAnimation As HScrollBar
    Friend WithEvents chkActiveReward As CheckBox
    Friend WithEvents scrlSelectItem As HScrollBar
    Friend WithEvents scrlItemReward As HScrollBar
    Friend WithEvents scrlItemVal As HScrollBar
    Friend WithEvents numItemLuck As NumericUpDown
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProjectile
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmbSkill = New System.Windows.Forms.ComboBox()
        Me.cmbItem = New System.Windows.Forms.ComboBox()
        Me.numShieldBreaker = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbAnimation = New System.Windows.Forms.ComboBox()
        Me.cmbBuff = New System.Windows.Forms.ComboBox()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.chkLight = New System.Windows.Forms.CheckBox()
        Me.picProjectil = New System.Windows.Forms.PictureBox()
        Me.lblProjectilRange = New System.Windows.Forms.Label()
        Me.lblProjectilSpeed = New System.Windows.Forms.Label()
        Me.lblProjectilDamage = New System.Windows.Forms.Label()
        Me.lblProjectilPic = New System.Windows.Forms.Label()
        Me.scrlProjectilRange = New System.Windows.Forms.HScrollBar()
        Me.scrlProjectilSpeed = New System.Windows.Forms.HScrollBar()
        Me.scrlProjectilDamage = New System.Windows.Forms.HScrollBar()
        Me.scrlProjectilPic = New System.Windows.Forms.HScrollBar()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.tmrProjectil = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox4.SuspendLayout()
        CType(Me.numShieldBreaker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picProjectil, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbSkill)
        Me.GroupBox4.Controls.Add(Me.cmbItem)
        Me.GroupBox4.Controls.Add(Me.numShieldBreaker)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.cmbAnimation)
        Me.GroupBox4.Controls.Add(Me.cmbBuff)
        Me.GroupBox4.Controls.Add(Me.cmbType)
        Me.GroupBox4.Controls.Add(Me.chkLight)
        Me.GroupBox4.Controls.Add(Me.picProjectil)
        Me.GroupBox4.Controls.Add(Me.lblProjectilRange)
        Me.GroupBox4.Controls.Add(Me.lblProjectilSpeed)
        Me.GroupBox4.Controls.Add(Me.lblProjectilDamage)
        Me.GroupBox4.Controls.Add(Me.lblProjectilPic)
        Me.GroupBox4.Controls.Add(Me.scrlProjectilRange)
        Me.GroupBox4.Controls.Add(Me.scrlProjectilSpeed)
        Me.GroupBox4.Controls.Add(Me.scrlProjectilDamage)
        Me.GroupBox4.Controls.Add(Me.scrlProjectilPic)
        Me.GroupBox4.Location = New System.Drawing.Point(278, 38)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(283, 345)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Projectil"
        '
        'cmbSkill
        '
        Me.cmbSkill.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSkill.FormattingEnabled = True
        Me.cmbSkill.Items.AddRange(New Object() {"None", "HealHP", "HealMP", "Defense", "Damage", "Magic", "Confused", "Blindness", "Mute", "Burned", "Freezing", "Tired", "Element", "Poisoned", "Electrocuted"})
        Me.cmbSkill.Location = New System.Drawing.Point(11, 264)
        Me.cmbSkill.Name = "cmbSkill"
        Me.cmbSkill.Size = New System.Drawing.Size(242, 21)
        Me.cmbSkill.TabIndex = 98
        '
        'cmbItem
        '
        Me.cmbItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItem.FormattingEnabled = True
        Me.cmbItem.Items.AddRange(New Object() {"None", "HealHP", "HealMP", "Defense", "Damage", "Magic", "Confused", "Blindness", "Mute", "Burned", "Freezing", "Tired", "Element", "Poisoned", "Electrocuted"})
        Me.cmbItem.Location = New System.Drawing.Point(11, 237)
        Me.cmbItem.Name = "cmbItem"
        Me.cmbItem.Size = New System.Drawing.Size(242, 21)
        Me.cmbItem.TabIndex = 97
        '
        'numShieldBreaker
        '
        Me.numShieldBreaker.Location = New System.Drawing.Point(175, 102)
        Me.numShieldBreaker.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numShieldBreaker.Name = "numShieldBreaker"
        Me.numShieldBreaker.Size = New System.Drawing.Size(73, 20)
        Me.numShieldBreaker.TabIndex = 96
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(172, 87)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 95
        Me.Label6.Text = "Shield Breaker:"
        '
        'cmbAnimation
        '
        Me.cmbAnimation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnimation.FormattingEnabled = True
        Me.cmbAnimation.Items.AddRange(New Object() {"Single", "Double-X", "Double-Y", "Cross"})
        Me.cmbAnimation.Location = New System.Drawing.Point(6, 134)
        Me.cmbAnimation.Name = "cmbAnimation"
        Me.cmbAnimation.Size = New System.Drawing.Size(242, 21)
        Me.cmbAnimation.TabIndex = 94
        '
        'cmbBuff
        '
        Me.cmbBuff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuff.FormattingEnabled = True
        Me.cmbBuff.Items.AddRange(New Object() {"None", "HealHP", "HealMP", "Defense", "Damage", "Magic", "Confused", "Blindness", "Mute", "Burned", "Freezing", "Tired", "Element", "Poisoned", "Electrocuted"})
        Me.cmbBuff.Location = New System.Drawing.Point(11, 211)
        Me.cmbBuff.Name = "cmbBuff"
        Me.cmbBuff.Size = New System.Drawing.Size(242, 21)
        Me.cmbBuff.TabIndex = 93
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Items.AddRange(New Object() {"Single", "Double-X", "Double-Y", "Cross", "Tile", "Tile Interval"})
        Me.cmbType.Location = New System.Drawing.Point(11, 184)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(242, 21)
        Me.cmbType.TabIndex = 92
        '
        'chkLight
        '
        Me.chkLight.AutoSize = True
        Me.chkLight.Location = New System.Drawing.Point(11, 161)
        Me.chkLight.Name = "chkLight"
        Me.chkLight.Size = New System.Drawing.Size(49, 17)
        Me.chkLight.TabIndex = 60
        Me.chkLight.Text = "Light"
        Me.chkLight.UseVisualStyleBackColor = True
        '
        'picProjectil
        '
        Me.picProjectil.BackColor = System.Drawing.Color.Black
        Me.picProjectil.Location = New System.Drawing.Point(175, 18)
        Me.picProjectil.Name = "picProjectil"
        Me.picProjectil.Size = New System.Drawing.Size(32, 32)
        Me.picProjectil.TabIndex = 16
        Me.picProjectil.TabStop = False
        '
        'lblProjectilRange
        '
        Me.lblProjectilRange.AutoSize = True
        Me.lblProjectilRange.Location = New System.Drawing.Point(8, 104)
        Me.lblProjectilRange.Name = "lblProjectilRange"
        Me.lblProjectilRange.Size = New System.Drawing.Size(51, 13)
        Me.lblProjectilRange.TabIndex = 57
        Me.lblProjectilRange.Text = "Rango: 0"
        '
        'lblProjectilSpeed
        '
        Me.lblProjectilSpeed.AccessibleRole = System.Windows.Forms.AccessibleRole.OutlineButton
        Me.lblProjectilSpeed.AutoSize = True
        Me.lblProjectilSpeed.Location = New System.Drawing.Point(8, 77)
        Me.lblProjectilSpeed.Name = "lblProjectilSpeed"
        Me.lblProjectilSpeed.Size = New System.Drawing.Size(50, 13)
        Me.lblProjectilSpeed.TabIndex = 56
        Me.lblProjectilSpeed.Text = "Speed: 0"
        '
        'lblProjectilDamage
        '
        Me.lblProjectilDamage.AutoSize = True
        Me.lblProjectilDamage.Location = New System.Drawing.Point(8, 50)
        Me.lblProjectilDamage.Name = "lblProjectilDamage"
        Me.lblProjectilDamage.Size = New System.Drawing.Size(41, 13)
        Me.lblProjectilDamage.TabIndex = 55
        Me.lblProjectilDamage.Text = "Dmg: 0"
        '
        'lblProjectilPic
        '
        Me.lblProjectilPic.AutoSize = True
        Me.lblProjectilPic.Location = New System.Drawing.Point(8, 16)
        Me.lblProjectilPic.Name = "lblProjectilPic"
        Me.lblProjectilPic.Size = New System.Drawing.Size(34, 13)
        Me.lblProjectilPic.TabIndex = 54
        Me.lblProjectilPic.Text = "Pic: 0"
        '
        'scrlProjectilRange
        '
        Me.scrlProjectilRange.LargeChange = 1
        Me.scrlProjectilRange.Location = New System.Drawing.Point(11, 117)
        Me.scrlProjectilRange.Name = "scrlProjectilRange"
        Me.scrlProjectilRange.Size = New System.Drawing.Size(152, 14)
        Me.scrlProjectilRange.TabIndex = 53
        '
        'scrlProjectilSpeed
        '
        Me.scrlProjectilSpeed.LargeChange = 1
        Me.scrlProjectilSpeed.Location = New System.Drawing.Point(11, 90)
        Me.scrlProjectilSpeed.Maximum = 500
        Me.scrlProjectilSpeed.Name = "scrlProjectilSpeed"
        Me.scrlProjectilSpeed.Size = New System.Drawing.Size(152, 14)
        Me.scrlProjectilSpeed.TabIndex = 52
        '
        'scrlProjectilDamage
        '
        Me.scrlProjectilDamage.LargeChange = 1
        Me.scrlProjectilDamage.Location = New System.Drawing.Point(11, 63)
        Me.scrlProjectilDamage.Maximum = 32000
        Me.scrlProjectilDamage.Name = "scrlProjectilDamage"
        Me.scrlProjectilDamage.Size = New System.Drawing.Size(152, 14)
        Me.scrlProjectilDamage.TabIndex = 51
        '
        'scrlProjectilPic
        '
        Me.scrlProjectilPic.LargeChange = 1
        Me.scrlProjectilPic.Location = New System.Drawing.Point(11, 36)
        Me.scrlProjectilPic.Name = "scrlProjectilPic"
        Me.scrlProjectilPic.Size = New System.Drawing.Size(152, 14)
        Me.scrlProjectilPic.TabIndex = 50
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(260, 420)
        Me.lstIndex.TabIndex = 12
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(278, 389)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(120, 43)
        Me.cmdSave.TabIndex = 13
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(441, 389)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(120, 43)
        Me.cmdClose.TabIndex = 14
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(278, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(283, 20)
        Me.txtName.TabIndex = 15
        '
        'tmrProjectil
        '
        Me.tmrProjectil.Enabled = True
        '
        'frmProjectile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(573, 444)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lstIndex)
        Me.Controls.Add(Me.GroupBox4)
        Me.Name = "frmProjectile"
        Me.Text = "frmEditor_Projectil"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.numShieldBreaker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picProjectil, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents lblProjectilRange As Label
    Friend WithEvents lblProjectilSpeed As Label
    Friend WithEvents lblProjectilDamage As Label
    Friend WithEvents lblProjectilPic As Label
    Friend WithEvents scrlProjectilRange As HScrollBar
    Friend WithEvents scrlProjectilSpeed As HScrollBar
    Friend WithEvents scrlProjectilDamage As HScrollBar
    Friend WithEvents scrlProjectilPic As HScrollBar
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents txtName As TextBox
    Friend WithEvents picProjectil As PictureBox
    Friend WithEvents tmrProjectil As Timer
    Friend WithEvents chkLight As CheckBox
    Friend WithEvents cmbType As ComboBox
    Friend WithEvents cmbBuff As ComboBox
    Friend WithEvents cmbAnimation As ComboBox
    Friend WithEvents numShieldBreaker As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents cmbItem As ComboBox
    Friend WithEvents cmbSkill As ComboBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_ContentGuide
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbItemReward = New System.Windows.Forms.ComboBox()
        Me.cmbItemRewardIndex = New System.Windows.Forms.ComboBox()
        Me.txtCategory = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmbCategoryIndex = New System.Windows.Forms.ComboBox()
        Me.cmbIndex = New System.Windows.Forms.ComboBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.numLevelRequirement = New System.Windows.Forms.NumericUpDown()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.numFaceset = New System.Windows.Forms.NumericUpDown()
        Me.numMap = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbNpc = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.numMapPosX = New System.Windows.Forms.NumericUpDown()
        Me.numMapPosY = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.numImage = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxLevel = New System.Windows.Forms.Label()
        Me.numMaxLevelReq = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numLevelRequirement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numFaceset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapPosX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapPosY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMaxLevelReq, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbItemReward)
        Me.GroupBox1.Controls.Add(Me.cmbItemRewardIndex)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 439)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(356, 76)
        Me.GroupBox1.TabIndex = 145
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Item Reward"
        '
        'cmbItemReward
        '
        Me.cmbItemReward.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItemReward.FormattingEnabled = True
        Me.cmbItemReward.Items.AddRange(New Object() {"Empty"})
        Me.cmbItemReward.Location = New System.Drawing.Point(6, 46)
        Me.cmbItemReward.Name = "cmbItemReward"
        Me.cmbItemReward.Size = New System.Drawing.Size(344, 21)
        Me.cmbItemReward.TabIndex = 139
        '
        'cmbItemRewardIndex
        '
        Me.cmbItemRewardIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItemRewardIndex.FormattingEnabled = True
        Me.cmbItemRewardIndex.Items.AddRange(New Object() {"Empty"})
        Me.cmbItemRewardIndex.Location = New System.Drawing.Point(6, 19)
        Me.cmbItemRewardIndex.Name = "cmbItemRewardIndex"
        Me.cmbItemRewardIndex.Size = New System.Drawing.Size(344, 21)
        Me.cmbItemRewardIndex.TabIndex = 138
        '
        'txtCategory
        '
        Me.txtCategory.Location = New System.Drawing.Point(12, 92)
        Me.txtCategory.Name = "txtCategory"
        Me.txtCategory.Size = New System.Drawing.Size(356, 20)
        Me.txtCategory.TabIndex = 144
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(12, 39)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(356, 20)
        Me.txtName.TabIndex = 143
        '
        'cmbCategoryIndex
        '
        Me.cmbCategoryIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategoryIndex.FormattingEnabled = True
        Me.cmbCategoryIndex.Items.AddRange(New Object() {"Empty"})
        Me.cmbCategoryIndex.Location = New System.Drawing.Point(12, 65)
        Me.cmbCategoryIndex.Name = "cmbCategoryIndex"
        Me.cmbCategoryIndex.Size = New System.Drawing.Size(356, 21)
        Me.cmbCategoryIndex.TabIndex = 142
        '
        'cmbIndex
        '
        Me.cmbIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndex.FormattingEnabled = True
        Me.cmbIndex.Items.AddRange(New Object() {"None"})
        Me.cmbIndex.Location = New System.Drawing.Point(12, 12)
        Me.cmbIndex.Name = "cmbIndex"
        Me.cmbIndex.Size = New System.Drawing.Size(356, 21)
        Me.cmbIndex.TabIndex = 141
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(206, 521)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(162, 30)
        Me.btnCancel.TabIndex = 141
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 521)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(162, 30)
        Me.btnSave.TabIndex = 140
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'numLevelRequirement
        '
        Me.numLevelRequirement.Location = New System.Drawing.Point(12, 169)
        Me.numLevelRequirement.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numLevelRequirement.Name = "numLevelRequirement"
        Me.numLevelRequirement.Size = New System.Drawing.Size(93, 20)
        Me.numLevelRequirement.TabIndex = 146
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(12, 195)
        Me.txtDesc.MaxLength = 3000
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(356, 160)
        Me.txtDesc.TabIndex = 147
        '
        'numFaceset
        '
        Me.numFaceset.Location = New System.Drawing.Point(210, 169)
        Me.numFaceset.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numFaceset.Name = "numFaceset"
        Me.numFaceset.Size = New System.Drawing.Size(158, 20)
        Me.numFaceset.TabIndex = 148
        '
        'numMap
        '
        Me.numMap.Location = New System.Drawing.Point(190, 374)
        Me.numMap.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numMap.Name = "numMap"
        Me.numMap.Size = New System.Drawing.Size(175, 20)
        Me.numMap.TabIndex = 149
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 150
        Me.Label1.Text = "Level Requirement"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(210, 153)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 151
        Me.Label2.Text = "Faceset"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(187, 358)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(28, 13)
        Me.Label3.TabIndex = 152
        Me.Label3.Text = "Map"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 397)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 13)
        Me.Label4.TabIndex = 154
        Me.Label4.Text = "Position"
        '
        'cmbNpc
        '
        Me.cmbNpc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNpc.FormattingEnabled = True
        Me.cmbNpc.Items.AddRange(New Object() {"Empty"})
        Me.cmbNpc.Location = New System.Drawing.Point(12, 373)
        Me.cmbNpc.Name = "cmbNpc"
        Me.cmbNpc.Size = New System.Drawing.Size(175, 21)
        Me.cmbNpc.TabIndex = 156
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 357)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 157
        Me.Label5.Text = "Npc"
        '
        'numMapPosX
        '
        Me.numMapPosX.Location = New System.Drawing.Point(12, 413)
        Me.numMapPosX.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numMapPosX.Name = "numMapPosX"
        Me.numMapPosX.Size = New System.Drawing.Size(175, 20)
        Me.numMapPosX.TabIndex = 158
        '
        'numMapPosY
        '
        Me.numMapPosY.Location = New System.Drawing.Point(190, 413)
        Me.numMapPosY.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numMapPosY.Name = "numMapPosY"
        Me.numMapPosY.Size = New System.Drawing.Size(175, 20)
        Me.numMapPosY.TabIndex = 159
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 115)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 13)
        Me.Label6.TabIndex = 161
        Me.Label6.Text = "Image"
        '
        'numImage
        '
        Me.numImage.Location = New System.Drawing.Point(12, 131)
        Me.numImage.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numImage.Name = "numImage"
        Me.numImage.Size = New System.Drawing.Size(175, 20)
        Me.numImage.TabIndex = 160
        '
        'lblMaxLevel
        '
        Me.lblMaxLevel.AutoSize = True
        Me.lblMaxLevel.Location = New System.Drawing.Point(108, 153)
        Me.lblMaxLevel.Name = "lblMaxLevel"
        Me.lblMaxLevel.Size = New System.Drawing.Size(56, 13)
        Me.lblMaxLevel.TabIndex = 163
        Me.lblMaxLevel.Text = "Max Level"
        '
        'numMaxLevelReq
        '
        Me.numMaxLevelReq.Location = New System.Drawing.Point(111, 169)
        Me.numMaxLevelReq.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numMaxLevelReq.Name = "numMaxLevelReq"
        Me.numMaxLevelReq.Size = New System.Drawing.Size(93, 20)
        Me.numMaxLevelReq.TabIndex = 162
        '
        'frmEditor_ContentGuide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(377, 562)
        Me.Controls.Add(Me.lblMaxLevel)
        Me.Controls.Add(Me.numMaxLevelReq)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.numImage)
        Me.Controls.Add(Me.numMapPosY)
        Me.Controls.Add(Me.numMapPosX)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbNpc)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.numMap)
        Me.Controls.Add(Me.numFaceset)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.numLevelRequirement)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.txtCategory)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmbCategoryIndex)
        Me.Controls.Add(Me.cmbIndex)
        Me.Name = "frmEditor_ContentGuide"
        Me.Text = "frmEditor_ContentGuide"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.numLevelRequirement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numFaceset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapPosX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapPosY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMaxLevelReq, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbItemReward As System.Windows.Forms.ComboBox
    Friend WithEvents cmbItemRewardIndex As System.Windows.Forms.ComboBox
    Friend WithEvents txtCategory As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cmbCategoryIndex As System.Windows.Forms.ComboBox
    Friend WithEvents cmbIndex As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents numLevelRequirement As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents numFaceset As System.Windows.Forms.NumericUpDown
    Friend WithEvents numMap As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbNpc As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents numMapPosX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numMapPosY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents numImage As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxLevel As System.Windows.Forms.Label
    Friend WithEvents numMaxLevelReq As System.Windows.Forms.NumericUpDown

End Class

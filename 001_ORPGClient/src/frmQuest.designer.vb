<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuest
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
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.chkRepeat = New System.Windows.Forms.CheckBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdSSave = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkStatus = New System.Windows.Forms.CheckBox()
        Me.optDialog2 = New System.Windows.Forms.RadioButton()
        Me.optDialog = New System.Windows.Forms.RadioButton()
        Me.numSprite = New System.Windows.Forms.NumericUpDown()
        Me.txtTaskLog = New System.Windows.Forms.TextBox()
        Me.lblSelected = New System.Windows.Forms.Label()
        Me.scrlTotalTasks = New System.Windows.Forms.HScrollBar()
        Me.numItemRewValue = New System.Windows.Forms.NumericUpDown()
        Me.cmdItemRewRemove = New System.Windows.Forms.Button()
        Me.cmdItemRew = New System.Windows.Forms.Button()
        Me.lstItemRew = New System.Windows.Forms.ListBox()
        Me.lblAmount = New System.Windows.Forms.Label()
        Me.lblResource = New System.Windows.Forms.Label()
        Me.lblMap = New System.Windows.Forms.Label()
        Me.lblNPC = New System.Windows.Forms.Label()
        Me.chkEnd = New System.Windows.Forms.CheckBox()
        Me.scrlAmount = New System.Windows.Forms.HScrollBar()
        Me.scrlResource = New System.Windows.Forms.HScrollBar()
        Me.scrlMap = New System.Windows.Forms.HScrollBar()
        Me.scrlNPC = New System.Windows.Forms.HScrollBar()
        Me.cmdReqClassRemove = New System.Windows.Forms.Button()
        Me.cmdReqClass = New System.Windows.Forms.Button()
        Me.lstReqClass = New System.Windows.Forms.ListBox()
        Me.scrlTaskNum = New System.Windows.Forms.HScrollBar()
        Me.lblTaskNum = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkSecretQuest = New System.Windows.Forms.CheckBox()
        Me.cmbPromotion = New System.Windows.Forms.ComboBox()
        Me.txtNameES = New System.Windows.Forms.TextBox()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.cmbOwner = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblAnimation = New System.Windows.Forms.Label()
        Me.cmbCondition = New System.Windows.Forms.ComboBox()
        Me.scrlAnimation = New System.Windows.Forms.HScrollBar()
        Me.cmbItemRew = New System.Windows.Forms.ComboBox()
        Me.cmbItem = New System.Windows.Forms.ComboBox()
        Me.txtStory = New System.Windows.Forms.TextBox()
        Me.cmbTutorial = New System.Windows.Forms.ComboBox()
        Me.lblQuestLevelInfo = New System.Windows.Forms.Label()
        Me.cmbRecipe = New System.Windows.Forms.ComboBox()
        Me.cmbPartyQuest = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtMapWarpPosition = New System.Windows.Forms.TextBox()
        Me.lblWarpMap = New System.Windows.Forms.Label()
        Me.scrlMapWarp = New System.Windows.Forms.HScrollBar()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbAwardReward = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.numCalaveraReward = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbVariable = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbRecipeReward = New System.Windows.Forms.ComboBox()
        Me.scrlExp = New System.Windows.Forms.HScrollBar()
        Me.lblExp = New System.Windows.Forms.Label()
        Me.cmbElementReward = New System.Windows.Forms.ComboBox()
        Me.cmbSpellRewardMod = New System.Windows.Forms.ComboBox()
        Me.scrlSpell = New System.Windows.Forms.HScrollBar()
        Me.lblSpell = New System.Windows.Forms.Label()
        Me.cmbSpellUse = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbTaskType = New System.Windows.Forms.ComboBox()
        Me.chkAutoComplete = New System.Windows.Forms.CheckBox()
        Me.cmbTaskClass = New System.Windows.Forms.ComboBox()
        Me.txtQuestLog = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numTaskImage = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTaskVector = New System.Windows.Forms.TextBox()
        Me.lblTaskType = New System.Windows.Forms.Label()
        Me.cmbQuestType = New System.Windows.Forms.ComboBox()
        Me.lblItemRew = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmbQuestAtEnd = New System.Windows.Forms.ComboBox()
        Me.chkCompleteQuest = New System.Windows.Forms.CheckBox()
        Me.lblReqClass = New System.Windows.Forms.Label()
        Me.lblReqLevel = New System.Windows.Forms.Label()
        Me.lblReqQuest = New System.Windows.Forms.Label()
        Me.scrlReqClass = New System.Windows.Forms.HScrollBar()
        Me.scrlReqLevel = New System.Windows.Forms.HScrollBar()
        Me.scrlReqQuest = New System.Windows.Forms.HScrollBar()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblQuestListExperience = New System.Windows.Forms.Label()
        Me.rdbClass = New System.Windows.Forms.RadioButton()
        Me.lblQuestCount = New System.Windows.Forms.Label()
        Me.rdbLevel = New System.Windows.Forms.RadioButton()
        Me.lstQuestList = New System.Windows.Forms.ListBox()
        Me.cmbQuestList = New System.Windows.Forms.ComboBox()
        Me.txtQuote = New System.Windows.Forms.TextBox()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.lblQuoteCount = New System.Windows.Forms.Label()
        Me.btnCreateTextFile = New System.Windows.Forms.Button()
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.numSprite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numItemRewValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numCalaveraReward, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTaskImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lstIndex)
        Me.GroupBox1.Controls.Add(Me.txtSearch)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(224, 489)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Quest Editor"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 441)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Search:"
        '
        'lstIndex
        '
        Me.lstIndex.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(6, 18)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(210, 420)
        Me.lstIndex.TabIndex = 0
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(6, 459)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(210, 20)
        Me.txtSearch.TabIndex = 1
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(70, 9)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(425, 20)
        Me.txtName.TabIndex = 0
        '
        'chkRepeat
        '
        Me.chkRepeat.AutoSize = True
        Me.chkRepeat.Location = New System.Drawing.Point(6, 59)
        Me.chkRepeat.Name = "chkRepeat"
        Me.chkRepeat.Size = New System.Drawing.Size(115, 17)
        Me.chkRepeat.TabIndex = 16
        Me.chkRepeat.Text = "Repetative Quest?"
        Me.chkRepeat.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(16, 498)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(101, 34)
        Me.cmdSave.TabIndex = 11
        Me.cmdSave.Text = "Save and Close"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdSSave
        '
        Me.cmdSSave.Location = New System.Drawing.Point(123, 498)
        Me.cmdSSave.Name = "cmdSSave"
        Me.cmdSSave.Size = New System.Drawing.Size(101, 34)
        Me.cmdSSave.TabIndex = 12
        Me.cmdSSave.Text = "Save"
        Me.cmdSSave.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(16, 538)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(101, 34)
        Me.cmdDelete.TabIndex = 13
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(123, 538)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(101, 34)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkStatus)
        Me.GroupBox4.Controls.Add(Me.optDialog2)
        Me.GroupBox4.Controls.Add(Me.optDialog)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(238, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(427, 42)
        Me.GroupBox4.TabIndex = 15
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Tasks"
        '
        'chkStatus
        '
        Me.chkStatus.AutoSize = True
        Me.chkStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStatus.ForeColor = System.Drawing.Color.DarkGreen
        Me.chkStatus.Location = New System.Drawing.Point(338, 17)
        Me.chkStatus.Name = "chkStatus"
        Me.chkStatus.Size = New System.Drawing.Size(83, 17)
        Me.chkStatus.TabIndex = 84
        Me.chkStatus.Text = "Finalizado"
        Me.chkStatus.UseVisualStyleBackColor = True
        '
        'optDialog2
        '
        Me.optDialog2.AutoSize = True
        Me.optDialog2.Location = New System.Drawing.Point(69, 18)
        Me.optDialog2.Name = "optDialog2"
        Me.optDialog2.Size = New System.Drawing.Size(83, 17)
        Me.optDialog2.TabIndex = 84
        Me.optDialog2.TabStop = True
        Me.optDialog2.Text = "Al completar"
        Me.optDialog2.UseVisualStyleBackColor = True
        '
        'optDialog
        '
        Me.optDialog.AutoSize = True
        Me.optDialog.Checked = True
        Me.optDialog.Location = New System.Drawing.Point(9, 18)
        Me.optDialog.Name = "optDialog"
        Me.optDialog.Size = New System.Drawing.Size(55, 17)
        Me.optDialog.TabIndex = 83
        Me.optDialog.TabStop = True
        Me.optDialog.Text = "Ayuda"
        Me.optDialog.UseVisualStyleBackColor = True
        '
        'numSprite
        '
        Me.numSprite.Location = New System.Drawing.Point(535, 52)
        Me.numSprite.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numSprite.Name = "numSprite"
        Me.numSprite.Size = New System.Drawing.Size(130, 20)
        Me.numSprite.TabIndex = 82
        '
        'txtTaskLog
        '
        Me.txtTaskLog.Location = New System.Drawing.Point(412, 6)
        Me.txtTaskLog.Name = "txtTaskLog"
        Me.txtTaskLog.Size = New System.Drawing.Size(347, 20)
        Me.txtTaskLog.TabIndex = 14
        '
        'lblSelected
        '
        Me.lblSelected.AutoSize = True
        Me.lblSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelected.ForeColor = System.Drawing.Color.Maroon
        Me.lblSelected.Location = New System.Drawing.Point(7, 14)
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(104, 13)
        Me.lblSelected.TabIndex = 8
        Me.lblSelected.Text = "Selected Task: 1"
        '
        'scrlTotalTasks
        '
        Me.scrlTotalTasks.LargeChange = 1
        Me.scrlTotalTasks.Location = New System.Drawing.Point(10, 32)
        Me.scrlTotalTasks.Maximum = 10
        Me.scrlTotalTasks.Minimum = 1
        Me.scrlTotalTasks.Name = "scrlTotalTasks"
        Me.scrlTotalTasks.Size = New System.Drawing.Size(396, 18)
        Me.scrlTotalTasks.TabIndex = 1
        Me.scrlTotalTasks.Value = 1
        '
        'numItemRewValue
        '
        Me.numItemRewValue.Location = New System.Drawing.Point(597, 47)
        Me.numItemRewValue.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numItemRewValue.Name = "numItemRewValue"
        Me.numItemRewValue.Size = New System.Drawing.Size(162, 20)
        Me.numItemRewValue.TabIndex = 69
        '
        'cmdItemRewRemove
        '
        Me.cmdItemRewRemove.Location = New System.Drawing.Point(721, 266)
        Me.cmdItemRewRemove.Name = "cmdItemRewRemove"
        Me.cmdItemRewRemove.Size = New System.Drawing.Size(38, 37)
        Me.cmdItemRewRemove.TabIndex = 7
        Me.cmdItemRewRemove.Text = "Del"
        Me.cmdItemRewRemove.UseVisualStyleBackColor = True
        '
        'cmdItemRew
        '
        Me.cmdItemRew.Location = New System.Drawing.Point(683, 266)
        Me.cmdItemRew.Name = "cmdItemRew"
        Me.cmdItemRew.Size = New System.Drawing.Size(38, 37)
        Me.cmdItemRew.TabIndex = 6
        Me.cmdItemRew.Text = "Add"
        Me.cmdItemRew.UseVisualStyleBackColor = True
        '
        'lstItemRew
        '
        Me.lstItemRew.FormattingEnabled = True
        Me.lstItemRew.Items.AddRange(New Object() {"None"})
        Me.lstItemRew.Location = New System.Drawing.Point(431, 143)
        Me.lstItemRew.Name = "lstItemRew"
        Me.lstItemRew.Size = New System.Drawing.Size(328, 121)
        Me.lstItemRew.TabIndex = 5
        '
        'lblAmount
        '
        Me.lblAmount.AutoSize = True
        Me.lblAmount.Location = New System.Drawing.Point(9, 235)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(46, 13)
        Me.lblAmount.TabIndex = 12
        Me.lblAmount.Text = "Value: 0"
        '
        'lblResource
        '
        Me.lblResource.AutoSize = True
        Me.lblResource.Location = New System.Drawing.Point(8, 178)
        Me.lblResource.Name = "lblResource"
        Me.lblResource.Size = New System.Drawing.Size(85, 13)
        Me.lblResource.TabIndex = 10
        Me.lblResource.Text = "Resource: None"
        '
        'lblMap
        '
        Me.lblMap.AutoSize = True
        Me.lblMap.Location = New System.Drawing.Point(8, 146)
        Me.lblMap.Name = "lblMap"
        Me.lblMap.Size = New System.Drawing.Size(60, 13)
        Me.lblMap.TabIndex = 9
        Me.lblMap.Text = "Map: None"
        '
        'lblNPC
        '
        Me.lblNPC.AutoSize = True
        Me.lblNPC.Location = New System.Drawing.Point(8, 77)
        Me.lblNPC.Name = "lblNPC"
        Me.lblNPC.Size = New System.Drawing.Size(59, 13)
        Me.lblNPC.TabIndex = 7
        Me.lblNPC.Text = "Npc: None"
        '
        'chkEnd
        '
        Me.chkEnd.AutoSize = True
        Me.chkEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnd.ForeColor = System.Drawing.Color.DarkGreen
        Me.chkEnd.Location = New System.Drawing.Point(431, 270)
        Me.chkEnd.Name = "chkEnd"
        Me.chkEnd.Size = New System.Drawing.Size(121, 17)
        Me.chkEnd.TabIndex = 6
        Me.chkEnd.Text = "End Quest Now?"
        Me.chkEnd.UseVisualStyleBackColor = True
        '
        'scrlAmount
        '
        Me.scrlAmount.Location = New System.Drawing.Point(11, 249)
        Me.scrlAmount.Maximum = 32768
        Me.scrlAmount.Name = "scrlAmount"
        Me.scrlAmount.Size = New System.Drawing.Size(196, 14)
        Me.scrlAmount.TabIndex = 5
        '
        'scrlResource
        '
        Me.scrlResource.Location = New System.Drawing.Point(11, 192)
        Me.scrlResource.Maximum = 255
        Me.scrlResource.Name = "scrlResource"
        Me.scrlResource.Size = New System.Drawing.Size(196, 14)
        Me.scrlResource.TabIndex = 3
        '
        'scrlMap
        '
        Me.scrlMap.Location = New System.Drawing.Point(11, 160)
        Me.scrlMap.Name = "scrlMap"
        Me.scrlMap.Size = New System.Drawing.Size(196, 14)
        Me.scrlMap.TabIndex = 2
        '
        'scrlNPC
        '
        Me.scrlNPC.Location = New System.Drawing.Point(10, 91)
        Me.scrlNPC.Maximum = 500
        Me.scrlNPC.Name = "scrlNPC"
        Me.scrlNPC.Size = New System.Drawing.Size(196, 14)
        Me.scrlNPC.TabIndex = 0
        '
        'cmdReqClassRemove
        '
        Me.cmdReqClassRemove.Location = New System.Drawing.Point(122, 220)
        Me.cmdReqClassRemove.Name = "cmdReqClassRemove"
        Me.cmdReqClassRemove.Size = New System.Drawing.Size(101, 31)
        Me.cmdReqClassRemove.TabIndex = 9
        Me.cmdReqClassRemove.Text = "Del"
        Me.cmdReqClassRemove.UseVisualStyleBackColor = True
        '
        'cmdReqClass
        '
        Me.cmdReqClass.Location = New System.Drawing.Point(9, 220)
        Me.cmdReqClass.Name = "cmdReqClass"
        Me.cmdReqClass.Size = New System.Drawing.Size(107, 31)
        Me.cmdReqClass.TabIndex = 8
        Me.cmdReqClass.Text = "Add"
        Me.cmdReqClass.UseVisualStyleBackColor = True
        '
        'lstReqClass
        '
        Me.lstReqClass.FormattingEnabled = True
        Me.lstReqClass.Location = New System.Drawing.Point(9, 122)
        Me.lstReqClass.Name = "lstReqClass"
        Me.lstReqClass.Size = New System.Drawing.Size(214, 95)
        Me.lstReqClass.TabIndex = 7
        '
        'scrlTaskNum
        '
        Me.scrlTaskNum.LargeChange = 1
        Me.scrlTaskNum.Location = New System.Drawing.Point(431, 90)
        Me.scrlTaskNum.Maximum = 10
        Me.scrlTaskNum.Name = "scrlTaskNum"
        Me.scrlTaskNum.Size = New System.Drawing.Size(155, 20)
        Me.scrlTaskNum.TabIndex = 17
        '
        'lblTaskNum
        '
        Me.lblTaskNum.AutoSize = True
        Me.lblTaskNum.Location = New System.Drawing.Point(428, 74)
        Me.lblTaskNum.Name = "lblTaskNum"
        Me.lblTaskNum.Size = New System.Drawing.Size(68, 13)
        Me.lblTaskNum.TabIndex = 18
        Me.lblTaskNum.Text = "Task Num: 0"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(238, 156)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(777, 524)
        Me.TabControl1.TabIndex = 19
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkSecretQuest)
        Me.TabPage1.Controls.Add(Me.cmbPromotion)
        Me.TabPage1.Controls.Add(Me.txtNameES)
        Me.TabPage1.Controls.Add(Me.cmbType)
        Me.TabPage1.Controls.Add(Me.cmbOwner)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtName)
        Me.TabPage1.Controls.Add(Me.chkRepeat)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(769, 498)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Quest Info"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkSecretQuest
        '
        Me.chkSecretQuest.AutoSize = True
        Me.chkSecretQuest.Location = New System.Drawing.Point(255, 100)
        Me.chkSecretQuest.Name = "chkSecretQuest"
        Me.chkSecretQuest.Size = New System.Drawing.Size(114, 17)
        Me.chkSecretQuest.TabIndex = 44
        Me.chkSecretQuest.Text = "Is a Secret Quest?"
        Me.chkSecretQuest.UseVisualStyleBackColor = True
        '
        'cmbPromotion
        '
        Me.cmbPromotion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPromotion.FormattingEnabled = True
        Me.cmbPromotion.Items.AddRange(New Object() {"Ninguna", "Cupones de Iki"})
        Me.cmbPromotion.Location = New System.Drawing.Point(6, 146)
        Me.cmbPromotion.Name = "cmbPromotion"
        Me.cmbPromotion.Size = New System.Drawing.Size(231, 21)
        Me.cmbPromotion.TabIndex = 43
        '
        'txtNameES
        '
        Me.txtNameES.Location = New System.Drawing.Point(70, 33)
        Me.txtNameES.Name = "txtNameES"
        Me.txtNameES.Size = New System.Drawing.Size(425, 20)
        Me.txtNameES.TabIndex = 42
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Items.AddRange(New Object() {"Normal", "Story", "Event", "Dungeon"})
        Me.cmbType.Location = New System.Drawing.Point(200, 59)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(231, 21)
        Me.cmbType.TabIndex = 41
        '
        'cmbOwner
        '
        Me.cmbOwner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOwner.FormattingEnabled = True
        Me.cmbOwner.Items.AddRange(New Object() {"None", "NPC SLAY", "GET ITEM", "NPC TALK", "MAP REACH", "KILL PLAYER", "RES. TRAIN", "NPC ITEM"})
        Me.cmbOwner.Location = New System.Drawing.Point(6, 119)
        Me.cmbOwner.Name = "cmbOwner"
        Me.cmbOwner.Size = New System.Drawing.Size(231, 21)
        Me.cmbOwner.TabIndex = 40
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Name:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Name(ES):"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblAnimation)
        Me.TabPage2.Controls.Add(Me.cmbCondition)
        Me.TabPage2.Controls.Add(Me.scrlAnimation)
        Me.TabPage2.Controls.Add(Me.cmbItemRew)
        Me.TabPage2.Controls.Add(Me.cmbItem)
        Me.TabPage2.Controls.Add(Me.txtStory)
        Me.TabPage2.Controls.Add(Me.cmbTutorial)
        Me.TabPage2.Controls.Add(Me.lblQuestLevelInfo)
        Me.TabPage2.Controls.Add(Me.cmbRecipe)
        Me.TabPage2.Controls.Add(Me.cmbPartyQuest)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.cmbSpellUse)
        Me.TabPage2.Controls.Add(Me.txtTaskLog)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.cmbTaskType)
        Me.TabPage2.Controls.Add(Me.chkAutoComplete)
        Me.TabPage2.Controls.Add(Me.cmbTaskClass)
        Me.TabPage2.Controls.Add(Me.txtQuestLog)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.numTaskImage)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.txtTaskVector)
        Me.TabPage2.Controls.Add(Me.lblTaskType)
        Me.TabPage2.Controls.Add(Me.numItemRewValue)
        Me.TabPage2.Controls.Add(Me.cmbQuestType)
        Me.TabPage2.Controls.Add(Me.scrlTaskNum)
        Me.TabPage2.Controls.Add(Me.lblTaskNum)
        Me.TabPage2.Controls.Add(Me.scrlNPC)
        Me.TabPage2.Controls.Add(Me.lblNPC)
        Me.TabPage2.Controls.Add(Me.scrlTotalTasks)
        Me.TabPage2.Controls.Add(Me.lblSelected)
        Me.TabPage2.Controls.Add(Me.cmdItemRewRemove)
        Me.TabPage2.Controls.Add(Me.lblItemRew)
        Me.TabPage2.Controls.Add(Me.cmdItemRew)
        Me.TabPage2.Controls.Add(Me.lblMap)
        Me.TabPage2.Controls.Add(Me.scrlMap)
        Me.TabPage2.Controls.Add(Me.lstItemRew)
        Me.TabPage2.Controls.Add(Me.lblResource)
        Me.TabPage2.Controls.Add(Me.scrlResource)
        Me.TabPage2.Controls.Add(Me.scrlAmount)
        Me.TabPage2.Controls.Add(Me.lblAmount)
        Me.TabPage2.Controls.Add(Me.chkEnd)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(769, 498)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Quest Task"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblAnimation
        '
        Me.lblAnimation.AutoSize = True
        Me.lblAnimation.Location = New System.Drawing.Point(9, 266)
        Me.lblAnimation.Name = "lblAnimation"
        Me.lblAnimation.Size = New System.Drawing.Size(56, 13)
        Me.lblAnimation.TabIndex = 104
        Me.lblAnimation.Text = "Animation:"
        '
        'cmbCondition
        '
        Me.cmbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondition.FormattingEnabled = True
        Me.cmbCondition.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbCondition.Location = New System.Drawing.Point(11, 212)
        Me.cmbCondition.Name = "cmbCondition"
        Me.cmbCondition.Size = New System.Drawing.Size(195, 21)
        Me.cmbCondition.TabIndex = 105
        '
        'scrlAnimation
        '
        Me.scrlAnimation.Location = New System.Drawing.Point(12, 280)
        Me.scrlAnimation.Maximum = 255
        Me.scrlAnimation.Name = "scrlAnimation"
        Me.scrlAnimation.Size = New System.Drawing.Size(196, 14)
        Me.scrlAnimation.TabIndex = 103
        '
        'cmbItemRew
        '
        Me.cmbItemRew.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItemRew.FormattingEnabled = True
        Me.cmbItemRew.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbItemRew.Location = New System.Drawing.Point(431, 46)
        Me.cmbItemRew.Name = "cmbItemRew"
        Me.cmbItemRew.Size = New System.Drawing.Size(155, 21)
        Me.cmbItemRew.TabIndex = 104
        '
        'cmbItem
        '
        Me.cmbItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItem.FormattingEnabled = True
        Me.cmbItem.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbItem.Location = New System.Drawing.Point(11, 116)
        Me.cmbItem.Name = "cmbItem"
        Me.cmbItem.Size = New System.Drawing.Size(195, 21)
        Me.cmbItem.TabIndex = 103
        '
        'txtStory
        '
        Me.txtStory.Location = New System.Drawing.Point(431, 329)
        Me.txtStory.MaxLength = 1250
        Me.txtStory.Multiline = True
        Me.txtStory.Name = "txtStory"
        Me.txtStory.Size = New System.Drawing.Size(328, 110)
        Me.txtStory.TabIndex = 102
        '
        'cmbTutorial
        '
        Me.cmbTutorial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTutorial.FormattingEnabled = True
        Me.cmbTutorial.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbTutorial.Location = New System.Drawing.Point(212, 165)
        Me.cmbTutorial.Name = "cmbTutorial"
        Me.cmbTutorial.Size = New System.Drawing.Size(194, 21)
        Me.cmbTutorial.TabIndex = 101
        '
        'lblQuestLevelInfo
        '
        Me.lblQuestLevelInfo.AutoSize = True
        Me.lblQuestLevelInfo.Location = New System.Drawing.Point(428, 312)
        Me.lblQuestLevelInfo.Name = "lblQuestLevelInfo"
        Me.lblQuestLevelInfo.Size = New System.Drawing.Size(89, 13)
        Me.lblQuestLevelInfo.TabIndex = 95
        Me.lblQuestLevelInfo.Text = "Mensaje de inicio"
        '
        'cmbRecipe
        '
        Me.cmbRecipe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecipe.FormattingEnabled = True
        Me.cmbRecipe.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbRecipe.Location = New System.Drawing.Point(212, 138)
        Me.cmbRecipe.Name = "cmbRecipe"
        Me.cmbRecipe.Size = New System.Drawing.Size(194, 21)
        Me.cmbRecipe.TabIndex = 94
        '
        'cmbPartyQuest
        '
        Me.cmbPartyQuest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPartyQuest.FormattingEnabled = True
        Me.cmbPartyQuest.Items.AddRange(New Object() {"0"})
        Me.cmbPartyQuest.Location = New System.Drawing.Point(212, 111)
        Me.cmbPartyQuest.Name = "cmbPartyQuest"
        Me.cmbPartyQuest.Size = New System.Drawing.Size(194, 21)
        Me.cmbPartyQuest.TabIndex = 91
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtMapWarpPosition)
        Me.GroupBox2.Controls.Add(Me.lblWarpMap)
        Me.GroupBox2.Controls.Add(Me.scrlMapWarp)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.cmbAwardReward)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.numCalaveraReward)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.cmbVariable)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmbRecipeReward)
        Me.GroupBox2.Controls.Add(Me.scrlExp)
        Me.GroupBox2.Controls.Add(Me.lblExp)
        Me.GroupBox2.Controls.Add(Me.cmbElementReward)
        Me.GroupBox2.Controls.Add(Me.cmbSpellRewardMod)
        Me.GroupBox2.Controls.Add(Me.scrlSpell)
        Me.GroupBox2.Controls.Add(Me.lblSpell)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 299)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(399, 193)
        Me.GroupBox2.TabIndex = 88
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Special Rewards"
        '
        'txtMapWarpPosition
        '
        Me.txtMapWarpPosition.Location = New System.Drawing.Point(205, 120)
        Me.txtMapWarpPosition.Name = "txtMapWarpPosition"
        Me.txtMapWarpPosition.Size = New System.Drawing.Size(188, 20)
        Me.txtMapWarpPosition.TabIndex = 105
        '
        'lblWarpMap
        '
        Me.lblWarpMap.AutoSize = True
        Me.lblWarpMap.Location = New System.Drawing.Point(202, 90)
        Me.lblWarpMap.Name = "lblWarpMap"
        Me.lblWarpMap.Size = New System.Drawing.Size(60, 13)
        Me.lblWarpMap.TabIndex = 104
        Me.lblWarpMap.Text = "Map: None"
        '
        'scrlMapWarp
        '
        Me.scrlMapWarp.Location = New System.Drawing.Point(205, 104)
        Me.scrlMapWarp.Name = "scrlMapWarp"
        Me.scrlMapWarp.Size = New System.Drawing.Size(196, 14)
        Me.scrlMapWarp.TabIndex = 103
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(202, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.TabIndex = 102
        Me.Label7.Text = "Award:"
        '
        'cmbAwardReward
        '
        Me.cmbAwardReward.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAwardReward.FormattingEnabled = True
        Me.cmbAwardReward.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbAwardReward.Location = New System.Drawing.Point(205, 66)
        Me.cmbAwardReward.Name = "cmbAwardReward"
        Me.cmbAwardReward.Size = New System.Drawing.Size(189, 21)
        Me.cmbAwardReward.TabIndex = 101
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(202, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 13)
        Me.Label10.TabIndex = 100
        Me.Label10.Text = "Calaveras:"
        '
        'numCalaveraReward
        '
        Me.numCalaveraReward.Location = New System.Drawing.Point(205, 27)
        Me.numCalaveraReward.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numCalaveraReward.Name = "numCalaveraReward"
        Me.numCalaveraReward.Size = New System.Drawing.Size(189, 20)
        Me.numCalaveraReward.TabIndex = 99
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 151)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(84, 13)
        Me.Label9.TabIndex = 98
        Me.Label9.Text = "Variable Toggle:"
        '
        'cmbVariable
        '
        Me.cmbVariable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVariable.FormattingEnabled = True
        Me.cmbVariable.Items.AddRange(New Object() {"None"})
        Me.cmbVariable.Location = New System.Drawing.Point(6, 167)
        Me.cmbVariable.Name = "cmbVariable"
        Me.cmbVariable.Size = New System.Drawing.Size(194, 21)
        Me.cmbVariable.TabIndex = 97
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 111)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 13)
        Me.Label8.TabIndex = 96
        Me.Label8.Text = "Recipe Reward:"
        '
        'cmbRecipeReward
        '
        Me.cmbRecipeReward.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecipeReward.FormattingEnabled = True
        Me.cmbRecipeReward.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbRecipeReward.Location = New System.Drawing.Point(6, 127)
        Me.cmbRecipeReward.Name = "cmbRecipeReward"
        Me.cmbRecipeReward.Size = New System.Drawing.Size(194, 21)
        Me.cmbRecipeReward.TabIndex = 95
        '
        'scrlExp
        '
        Me.scrlExp.Location = New System.Drawing.Point(6, 27)
        Me.scrlExp.Maximum = 32000
        Me.scrlExp.Name = "scrlExp"
        Me.scrlExp.Size = New System.Drawing.Size(196, 15)
        Me.scrlExp.TabIndex = 93
        '
        'lblExp
        '
        Me.lblExp.AutoSize = True
        Me.lblExp.Location = New System.Drawing.Point(3, 14)
        Me.lblExp.Name = "lblExp"
        Me.lblExp.Size = New System.Drawing.Size(112, 13)
        Me.lblExp.TabIndex = 94
        Me.lblExp.Text = "Experience Reward: 0"
        '
        'cmbElementReward
        '
        Me.cmbElementReward.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbElementReward.FormattingEnabled = True
        Me.cmbElementReward.Items.AddRange(New Object() {"0"})
        Me.cmbElementReward.Location = New System.Drawing.Point(6, 87)
        Me.cmbElementReward.Name = "cmbElementReward"
        Me.cmbElementReward.Size = New System.Drawing.Size(194, 21)
        Me.cmbElementReward.TabIndex = 92
        '
        'cmbSpellRewardMod
        '
        Me.cmbSpellRewardMod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpellRewardMod.FormattingEnabled = True
        Me.cmbSpellRewardMod.Items.AddRange(New Object() {"Slot #0", "Slot #1", "Slot #2"})
        Me.cmbSpellRewardMod.Location = New System.Drawing.Point(6, 45)
        Me.cmbSpellRewardMod.Name = "cmbSpellRewardMod"
        Me.cmbSpellRewardMod.Size = New System.Drawing.Size(194, 21)
        Me.cmbSpellRewardMod.TabIndex = 91
        '
        'scrlSpell
        '
        Me.scrlSpell.Location = New System.Drawing.Point(112, 69)
        Me.scrlSpell.Maximum = 255
        Me.scrlSpell.Name = "scrlSpell"
        Me.scrlSpell.Size = New System.Drawing.Size(88, 15)
        Me.scrlSpell.TabIndex = 88
        '
        'lblSpell
        '
        Me.lblSpell.AutoSize = True
        Me.lblSpell.Location = New System.Drawing.Point(3, 69)
        Me.lblSpell.Name = "lblSpell"
        Me.lblSpell.Size = New System.Drawing.Size(62, 13)
        Me.lblSpell.TabIndex = 89
        Me.lblSpell.Text = "Spell: None"
        '
        'cmbSpellUse
        '
        Me.cmbSpellUse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpellUse.FormattingEnabled = True
        Me.cmbSpellUse.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbSpellUse.Location = New System.Drawing.Point(212, 84)
        Me.cmbSpellUse.Name = "cmbSpellUse"
        Me.cmbSpellUse.Size = New System.Drawing.Size(194, 21)
        Me.cmbSpellUse.TabIndex = 84
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(594, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 80
        Me.Label6.Text = "Item Value:"
        '
        'cmbTaskType
        '
        Me.cmbTaskType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTaskType.FormattingEnabled = True
        Me.cmbTaskType.Items.AddRange(New Object() {"REQUIRE", "TAKE ", "GIVE", "WHEN TASK END REWARD", "WHEN TASK END TAKE"})
        Me.cmbTaskType.Location = New System.Drawing.Point(597, 89)
        Me.cmbTaskType.Name = "cmbTaskType"
        Me.cmbTaskType.Size = New System.Drawing.Size(162, 21)
        Me.cmbTaskType.TabIndex = 79
        '
        'chkAutoComplete
        '
        Me.chkAutoComplete.AutoSize = True
        Me.chkAutoComplete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoComplete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkAutoComplete.Location = New System.Drawing.Point(431, 287)
        Me.chkAutoComplete.Name = "chkAutoComplete"
        Me.chkAutoComplete.Size = New System.Drawing.Size(118, 17)
        Me.chkAutoComplete.TabIndex = 76
        Me.chkAutoComplete.Text = "Auto completar?"
        Me.chkAutoComplete.UseVisualStyleBackColor = True
        '
        'cmbTaskClass
        '
        Me.cmbTaskClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTaskClass.FormattingEnabled = True
        Me.cmbTaskClass.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbTaskClass.Location = New System.Drawing.Point(431, 116)
        Me.cmbTaskClass.Name = "cmbTaskClass"
        Me.cmbTaskClass.Size = New System.Drawing.Size(328, 21)
        Me.cmbTaskClass.TabIndex = 75
        '
        'txtQuestLog
        '
        Me.txtQuestLog.Location = New System.Drawing.Point(190, 6)
        Me.txtQuestLog.Name = "txtQuestLog"
        Me.txtQuestLog.Size = New System.Drawing.Size(216, 20)
        Me.txtQuestLog.TabIndex = 74
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(209, 226)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.TabIndex = 73
        Me.Label3.Text = "Task Image:"
        '
        'numTaskImage
        '
        Me.numTaskImage.Location = New System.Drawing.Point(212, 242)
        Me.numTaskImage.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.numTaskImage.Name = "numTaskImage"
        Me.numTaskImage.Size = New System.Drawing.Size(194, 20)
        Me.numTaskImage.TabIndex = 72
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(209, 186)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 71
        Me.Label2.Text = "Task Vector:"
        '
        'txtTaskVector
        '
        Me.txtTaskVector.Location = New System.Drawing.Point(212, 202)
        Me.txtTaskVector.Name = "txtTaskVector"
        Me.txtTaskVector.Size = New System.Drawing.Size(194, 20)
        Me.txtTaskVector.TabIndex = 70
        '
        'lblTaskType
        '
        Me.lblTaskType.AutoSize = True
        Me.lblTaskType.Location = New System.Drawing.Point(594, 73)
        Me.lblTaskType.Name = "lblTaskType"
        Me.lblTaskType.Size = New System.Drawing.Size(61, 13)
        Me.lblTaskType.TabIndex = 20
        Me.lblTaskType.Text = "Task Type:"
        '
        'cmbQuestType
        '
        Me.cmbQuestType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQuestType.FormattingEnabled = True
        Me.cmbQuestType.Items.AddRange(New Object() {"None", "HUNT NPC", "GET A ITEM", "TALK TO NPC", "REACH MAP", "GIVE ITEM TO NPC", "KILL PLAYER", "RESOURCE TRAIN", "GET ITEM FROM NPC", "BUY ITEM", "WALK", "REACH LEVEL", "MAKE A ITEM", "USE SPELL", "COMPLETE PARTY QUEST", "DRILL", "REACH PARTY LEVEL", "GET CARD", "USE ITEM", "SELL ITEM", "CHECK EVENT", "FISHING", "CATCH", "INVESTIGATE", "FORGE", "MANNEQUIN", "BUILD", "FILL POTION"})
        Me.cmbQuestType.Location = New System.Drawing.Point(10, 53)
        Me.cmbQuestType.Name = "cmbQuestType"
        Me.cmbQuestType.Size = New System.Drawing.Size(396, 21)
        Me.cmbQuestType.TabIndex = 39
        '
        'lblItemRew
        '
        Me.lblItemRew.AutoSize = True
        Me.lblItemRew.Location = New System.Drawing.Point(428, 32)
        Me.lblItemRew.Name = "lblItemRew"
        Me.lblItemRew.Size = New System.Drawing.Size(70, 13)
        Me.lblItemRew.TabIndex = 0
        Me.lblItemRew.Text = "Item Reward:"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.cmbQuestAtEnd)
        Me.TabPage3.Controls.Add(Me.chkCompleteQuest)
        Me.TabPage3.Controls.Add(Me.cmdReqClassRemove)
        Me.TabPage3.Controls.Add(Me.lblReqClass)
        Me.TabPage3.Controls.Add(Me.cmdReqClass)
        Me.TabPage3.Controls.Add(Me.lblReqLevel)
        Me.TabPage3.Controls.Add(Me.lstReqClass)
        Me.TabPage3.Controls.Add(Me.lblReqQuest)
        Me.TabPage3.Controls.Add(Me.scrlReqClass)
        Me.TabPage3.Controls.Add(Me.scrlReqLevel)
        Me.TabPage3.Controls.Add(Me.scrlReqQuest)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(769, 498)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Quest Req."
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(233, 79)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 13)
        Me.Label11.TabIndex = 105
        Me.Label11.Text = "Quest at End:"
        '
        'cmbQuestAtEnd
        '
        Me.cmbQuestAtEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQuestAtEnd.FormattingEnabled = True
        Me.cmbQuestAtEnd.Items.AddRange(New Object() {"Todas las Clases", "Caballero", "Acechador", "Mago", "Cazador", "Nigromante", "Druida"})
        Me.cmbQuestAtEnd.Location = New System.Drawing.Point(236, 95)
        Me.cmbQuestAtEnd.Name = "cmbQuestAtEnd"
        Me.cmbQuestAtEnd.Size = New System.Drawing.Size(189, 21)
        Me.cmbQuestAtEnd.TabIndex = 104
        '
        'chkCompleteQuest
        '
        Me.chkCompleteQuest.AutoSize = True
        Me.chkCompleteQuest.Location = New System.Drawing.Point(236, 59)
        Me.chkCompleteQuest.Name = "chkCompleteQuest"
        Me.chkCompleteQuest.Size = New System.Drawing.Size(76, 17)
        Me.chkCompleteQuest.TabIndex = 103
        Me.chkCompleteQuest.Text = "Complete?"
        Me.chkCompleteQuest.UseVisualStyleBackColor = True
        '
        'lblReqClass
        '
        Me.lblReqClass.AutoSize = True
        Me.lblReqClass.Location = New System.Drawing.Point(6, 81)
        Me.lblReqClass.Name = "lblReqClass"
        Me.lblReqClass.Size = New System.Drawing.Size(47, 13)
        Me.lblReqClass.TabIndex = 15
        Me.lblReqClass.Text = "Class : 0"
        '
        'lblReqLevel
        '
        Me.lblReqLevel.AutoSize = True
        Me.lblReqLevel.Location = New System.Drawing.Point(6, 7)
        Me.lblReqLevel.Name = "lblReqLevel"
        Me.lblReqLevel.Size = New System.Drawing.Size(45, 13)
        Me.lblReqLevel.TabIndex = 12
        Me.lblReqLevel.Text = "Level: 0"
        '
        'lblReqQuest
        '
        Me.lblReqQuest.AutoSize = True
        Me.lblReqQuest.Location = New System.Drawing.Point(6, 45)
        Me.lblReqQuest.Name = "lblReqQuest"
        Me.lblReqQuest.Size = New System.Drawing.Size(67, 13)
        Me.lblReqQuest.TabIndex = 13
        Me.lblReqQuest.Text = "Quest: None"
        '
        'scrlReqClass
        '
        Me.scrlReqClass.Location = New System.Drawing.Point(9, 95)
        Me.scrlReqClass.Name = "scrlReqClass"
        Me.scrlReqClass.Size = New System.Drawing.Size(214, 16)
        Me.scrlReqClass.TabIndex = 3
        '
        'scrlReqLevel
        '
        Me.scrlReqLevel.Location = New System.Drawing.Point(9, 22)
        Me.scrlReqLevel.Minimum = 1
        Me.scrlReqLevel.Name = "scrlReqLevel"
        Me.scrlReqLevel.Size = New System.Drawing.Size(214, 16)
        Me.scrlReqLevel.TabIndex = 0
        Me.scrlReqLevel.Value = 1
        '
        'scrlReqQuest
        '
        Me.scrlReqQuest.Location = New System.Drawing.Point(9, 59)
        Me.scrlReqQuest.Name = "scrlReqQuest"
        Me.scrlReqQuest.Size = New System.Drawing.Size(214, 15)
        Me.scrlReqQuest.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblQuestListExperience)
        Me.GroupBox3.Controls.Add(Me.rdbClass)
        Me.GroupBox3.Controls.Add(Me.lblQuestCount)
        Me.GroupBox3.Controls.Add(Me.rdbLevel)
        Me.GroupBox3.Controls.Add(Me.lstQuestList)
        Me.GroupBox3.Controls.Add(Me.cmbQuestList)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(1017, 178)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(174, 382)
        Me.GroupBox3.TabIndex = 45
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "QuestList"
        '
        'lblQuestListExperience
        '
        Me.lblQuestListExperience.AutoSize = True
        Me.lblQuestListExperience.Location = New System.Drawing.Point(6, 361)
        Me.lblQuestListExperience.Name = "lblQuestListExperience"
        Me.lblQuestListExperience.Size = New System.Drawing.Size(72, 13)
        Me.lblQuestListExperience.TabIndex = 85
        Me.lblQuestListExperience.Text = "Experience: 0"
        '
        'rdbClass
        '
        Me.rdbClass.AutoSize = True
        Me.rdbClass.Location = New System.Drawing.Point(66, 19)
        Me.rdbClass.Name = "rdbClass"
        Me.rdbClass.Size = New System.Drawing.Size(50, 17)
        Me.rdbClass.TabIndex = 84
        Me.rdbClass.TabStop = True
        Me.rdbClass.Text = "Class"
        Me.rdbClass.UseVisualStyleBackColor = True
        '
        'lblQuestCount
        '
        Me.lblQuestCount.AutoSize = True
        Me.lblQuestCount.Location = New System.Drawing.Point(122, 20)
        Me.lblQuestCount.Name = "lblQuestCount"
        Me.lblQuestCount.Size = New System.Drawing.Size(47, 13)
        Me.lblQuestCount.TabIndex = 44
        Me.lblQuestCount.Text = "Count: 0"
        '
        'rdbLevel
        '
        Me.rdbLevel.AutoSize = True
        Me.rdbLevel.Checked = True
        Me.rdbLevel.Location = New System.Drawing.Point(9, 18)
        Me.rdbLevel.Name = "rdbLevel"
        Me.rdbLevel.Size = New System.Drawing.Size(51, 17)
        Me.rdbLevel.TabIndex = 83
        Me.rdbLevel.TabStop = True
        Me.rdbLevel.Text = "Level"
        Me.rdbLevel.UseVisualStyleBackColor = True
        '
        'lstQuestList
        '
        Me.lstQuestList.FormattingEnabled = True
        Me.lstQuestList.Location = New System.Drawing.Point(9, 68)
        Me.lstQuestList.Name = "lstQuestList"
        Me.lstQuestList.Size = New System.Drawing.Size(160, 290)
        Me.lstQuestList.TabIndex = 42
        '
        'cmbQuestList
        '
        Me.cmbQuestList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQuestList.FormattingEnabled = True
        Me.cmbQuestList.Items.AddRange(New Object() {"0"})
        Me.cmbQuestList.Location = New System.Drawing.Point(9, 41)
        Me.cmbQuestList.Name = "cmbQuestList"
        Me.cmbQuestList.Size = New System.Drawing.Size(160, 21)
        Me.cmbQuestList.TabIndex = 43
        '
        'txtQuote
        '
        Me.txtQuote.Location = New System.Drawing.Point(238, 52)
        Me.txtQuote.MaxLength = 1250
        Me.txtQuote.Multiline = True
        Me.txtQuote.Name = "txtQuote"
        Me.txtQuote.Size = New System.Drawing.Size(291, 98)
        Me.txtQuote.TabIndex = 44
        '
        'cmbLanguage
        '
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Items.AddRange(New Object() {"Spanish", "English"})
        Me.cmbLanguage.Location = New System.Drawing.Point(535, 90)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(130, 21)
        Me.cmbLanguage.TabIndex = 82
        '
        'lblQuoteCount
        '
        Me.lblQuoteCount.AutoSize = True
        Me.lblQuoteCount.Location = New System.Drawing.Point(532, 74)
        Me.lblQuoteCount.Name = "lblQuoteCount"
        Me.lblQuoteCount.Size = New System.Drawing.Size(43, 13)
        Me.lblQuoteCount.TabIndex = 81
        Me.lblQuoteCount.Text = "0 Chars"
        '
        'btnCreateTextFile
        '
        Me.btnCreateTextFile.Location = New System.Drawing.Point(16, 578)
        Me.btnCreateTextFile.Name = "btnCreateTextFile"
        Me.btnCreateTextFile.Size = New System.Drawing.Size(101, 34)
        Me.btnCreateTextFile.TabIndex = 83
        Me.btnCreateTextFile.Text = "Text File"
        Me.btnCreateTextFile.UseVisualStyleBackColor = True
        '
        'picBox
        '
        Me.picBox.BackColor = System.Drawing.Color.Black
        Me.picBox.Location = New System.Drawing.Point(675, 4)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(511, 146)
        Me.picBox.TabIndex = 20
        Me.picBox.TabStop = False
        '
        'frmQuest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1201, 692)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCreateTextFile)
        Me.Controls.Add(Me.cmbLanguage)
        Me.Controls.Add(Me.lblQuoteCount)
        Me.Controls.Add(Me.numSprite)
        Me.Controls.Add(Me.txtQuote)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.picBox)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdSSave)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmQuest"
        Me.Text = "frmEditor_Quest"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.numSprite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numItemRewValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numCalaveraReward, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTaskImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstIndex As System.Windows.Forms.ListBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdSSave As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkRepeat As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents scrlTotalTasks As System.Windows.Forms.HScrollBar
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents lblResource As System.Windows.Forms.Label
    Friend WithEvents lblMap As System.Windows.Forms.Label
    Friend WithEvents lblNPC As System.Windows.Forms.Label
    Friend WithEvents chkEnd As System.Windows.Forms.CheckBox
    Friend WithEvents scrlAmount As System.Windows.Forms.HScrollBar
    Friend WithEvents scrlResource As System.Windows.Forms.HScrollBar
    Friend WithEvents scrlMap As System.Windows.Forms.HScrollBar
    Friend WithEvents scrlNPC As System.Windows.Forms.HScrollBar
    Friend WithEvents txtTaskLog As System.Windows.Forms.TextBox
    Friend WithEvents cmdReqClassRemove As System.Windows.Forms.Button
    Friend WithEvents cmdReqClass As System.Windows.Forms.Button
    Friend WithEvents lstReqClass As System.Windows.Forms.ListBox
    Friend WithEvents lstItemRew As System.Windows.Forms.ListBox
    Friend WithEvents cmdItemRewRemove As System.Windows.Forms.Button
    Friend WithEvents cmdItemRew As System.Windows.Forms.Button
    Friend WithEvents lblSelected As System.Windows.Forms.Label
    Friend WithEvents numItemRewValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTaskNum As System.Windows.Forms.Label
    Friend WithEvents scrlTaskNum As System.Windows.Forms.HScrollBar
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblReqClass As System.Windows.Forms.Label
    Friend WithEvents lblReqLevel As System.Windows.Forms.Label
    Friend WithEvents lblReqQuest As System.Windows.Forms.Label
    Friend WithEvents scrlReqClass As System.Windows.Forms.HScrollBar
    Friend WithEvents scrlReqLevel As System.Windows.Forms.HScrollBar
    Friend WithEvents scrlReqQuest As System.Windows.Forms.HScrollBar
    Friend WithEvents cmbQuestType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTaskVector As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents numTaskImage As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtQuestLog As System.Windows.Forms.TextBox
    Friend WithEvents cmbTaskClass As System.Windows.Forms.ComboBox
    Friend WithEvents chkAutoComplete As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOwner As System.Windows.Forms.ComboBox
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents picBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbTaskType As System.Windows.Forms.ComboBox
    Friend WithEvents lblTaskType As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents numSprite As System.Windows.Forms.NumericUpDown
    Friend WithEvents optDialog2 As System.Windows.Forms.RadioButton
    Friend WithEvents optDialog As System.Windows.Forms.RadioButton
    Friend WithEvents cmbSpellUse As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbRecipe As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPartyQuest As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbRecipeReward As System.Windows.Forms.ComboBox
    Friend WithEvents scrlExp As System.Windows.Forms.HScrollBar
    Friend WithEvents lblExp As System.Windows.Forms.Label
    Friend WithEvents cmbElementReward As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSpellRewardMod As System.Windows.Forms.ComboBox
    Friend WithEvents scrlSpell As System.Windows.Forms.HScrollBar
    Friend WithEvents lblSpell As System.Windows.Forms.Label
    Friend WithEvents lstQuestList As System.Windows.Forms.ListBox
    Friend WithEvents cmbQuestList As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuestCount As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbClass As System.Windows.Forms.RadioButton
    Friend WithEvents rdbLevel As System.Windows.Forms.RadioButton
    Friend WithEvents lblQuestListExperience As System.Windows.Forms.Label
    Friend WithEvents lblQuestLevelInfo As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbVariable As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents numCalaveraReward As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbTutorial As System.Windows.Forms.ComboBox
    Friend WithEvents txtQuote As System.Windows.Forms.TextBox
    Friend WithEvents cmbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuoteCount As System.Windows.Forms.Label
    Friend WithEvents btnCreateTextFile As System.Windows.Forms.Button
    Friend WithEvents chkCompleteQuest As System.Windows.Forms.CheckBox
    Friend WithEvents chkStatus As System.Windows.Forms.CheckBox
    Friend WithEvents txtStory As System.Windows.Forms.TextBox
    Friend WithEvents cmbItem As System.Windows.Forms.ComboBox
    Friend WithEvents txtNameES As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbItemRew As System.Windows.Forms.ComboBox
    Friend WithEvents lblItemRew As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbAwardReward As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCondition As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPromotion As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents cmbQuestAtEnd As ComboBox
    Friend WithEvents chkSecretQuest As CheckBox
    Friend WithEvents lblAnimation As Label
    Friend WithEvents scrlAnimation As HScrollBar
    Friend WithEvents lblWarpMap As Label
    Friend WithEvents scrlMapWarp As HScrollBar
    Friend WithEvents txtMapWarpPosition As TextBox
End Class

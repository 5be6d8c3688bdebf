Partial Class frmNpc
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.txtAttackSay = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkLootShared = New System.Windows.Forms.CheckBox()
        Me.cmbWeakThanValue = New System.Windows.Forms.ComboBox()
        Me.cmbWeakThanType = New System.Windows.Forms.ComboBox()
        Me.chkWorldBoss = New System.Windows.Forms.CheckBox()
        Me.chkNoShade = New System.Windows.Forms.CheckBox()
        Me.numLocation = New System.Windows.Forms.NumericUpDown()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.numLocationY = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkLootToInventory = New System.Windows.Forms.CheckBox()
        Me.fraSpell = New System.Windows.Forms.GroupBox()
        Me.lblSpellNum = New System.Windows.Forms.Label()
        Me.lblSpellName = New System.Windows.Forms.Label()
        Me.scrlSpellNum = New System.Windows.Forms.HScrollBar()
        Me.scrlSpell = New System.Windows.Forms.HScrollBar()
        Me.numLocationX = New System.Windows.Forms.NumericUpDown()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.chkStaticDefense = New System.Windows.Forms.CheckBox()
        Me.chkFestival = New System.Windows.Forms.CheckBox()
        Me.chkDummy = New System.Windows.Forms.CheckBox()
        Me.chkClick = New System.Windows.Forms.CheckBox()
        Me.cmbSwitchVariable = New System.Windows.Forms.ComboBox()
        Me.chkLockDirectional = New System.Windows.Forms.CheckBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cmbSpawnAtDeath = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.numYOffset = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.numXOffset = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.numScriptFrame = New System.Windows.Forms.NumericUpDown()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtScriptVariable = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.numScriptInterval = New System.Windows.Forms.NumericUpDown()
        Me.cmbScript = New System.Windows.Forms.ComboBox()
        Me.btnDelScript = New System.Windows.Forms.Button()
        Me.btnAddScript = New System.Windows.Forms.Button()
        Me.lstScriptList = New System.Windows.Forms.ListBox()
        Me.chkScript = New System.Windows.Forms.CheckBox()
        Me.chkInmortal = New System.Windows.Forms.CheckBox()
        Me.cmbRequireVar = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.fraInfo = New System.Windows.Forms.GroupBox()
        Me.cmbProjectile = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.numZoom = New System.Windows.Forms.NumericUpDown()
        Me.lblZoom = New System.Windows.Forms.Label()
        Me.numMagicDefense = New System.Windows.Forms.NumericUpDown()
        Me.chkList = New System.Windows.Forms.CheckedListBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cmbConditions = New System.Windows.Forms.ComboBox()
        Me.numDefense = New System.Windows.Forms.NumericUpDown()
        Me.lblDefense = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.numMagic = New System.Windows.Forms.NumericUpDown()
        Me.cmbPathfinding = New System.Windows.Forms.ComboBox()
        Me.lblMagic = New System.Windows.Forms.Label()
        Me.numRange = New System.Windows.Forms.NumericUpDown()
        Me.numSpawnSecs = New System.Windows.Forms.NumericUpDown()
        Me.cmbAnimation = New System.Windows.Forms.ComboBox()
        Me.picSprite = New System.Windows.Forms.PictureBox()
        Me.btnDelQuest = New System.Windows.Forms.Button()
        Me.cmbQuestList = New System.Windows.Forms.ComboBox()
        Me.btnAddQuest = New System.Windows.Forms.Button()
        Me.chkNoName = New System.Windows.Forms.CheckBox()
        Me.numExp = New System.Windows.Forms.NumericUpDown()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lstQuestList = New System.Windows.Forms.ListBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLevel = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblRange = New System.Windows.Forms.Label()
        Me.cmbLight = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.numDamage = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblCondition = New System.Windows.Forms.Label()
        Me.numHealth = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblSprite = New System.Windows.Forms.Label()
        Me.scrlSprite = New System.Windows.Forms.HScrollBar()
        Me.cmbBehaviour = New System.Windows.Forms.ComboBox()
        Me.lblMoveSpeed = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.scrlMoveSpeed = New System.Windows.Forms.HScrollBar()
        Me.lblAnimation = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.fraDrop = New System.Windows.Forms.GroupBox()
        Me.btnRemoveDrop = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.lstDrop = New System.Windows.Forms.ListBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmbCardNum = New System.Windows.Forms.ComboBox()
        Me.numCardDrop = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmbItem = New System.Windows.Forms.ComboBox()
        Me.numChance = New System.Windows.Forms.NumericUpDown()
        Me.numValue = New System.Windows.Forms.NumericUpDown()
        Me.picNPCDrop = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.numCalaveras = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.chkDojo = New System.Windows.Forms.CheckBox()
        Me.chkMount = New System.Windows.Forms.CheckBox()
        Me.chkMasterSkill = New System.Windows.Forms.CheckBox()
        Me.chkBlacksmith = New System.Windows.Forms.CheckBox()
        Me.chkChest = New System.Windows.Forms.CheckBox()
        Me.chkNotBasicAttack = New System.Windows.Forms.CheckBox()
        Me.cmbAchievements = New System.Windows.Forms.ComboBox()
        Me.cmbTileEffect = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.chkEvent = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreDamage = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.dudDeathAnimation = New System.Windows.Forms.DomainUpDown()
        Me.picDeathAnimation = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.lblDieAnim = New System.Windows.Forms.Label()
        Me.txtAttackSound = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.numHerb = New System.Windows.Forms.NumericUpDown()
        Me.numIce = New System.Windows.Forms.NumericUpDown()
        Me.numFire = New System.Windows.Forms.NumericUpDown()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.tmrGraphics = New System.Windows.Forms.Timer(Me.components)
        Me.Label33 = New System.Windows.Forms.Label()
        Me.dudNpcRequiredId = New System.Windows.Forms.DomainUpDown()
        Me.gpbNpcRequired = New System.Windows.Forms.GroupBox()
        Me.chkAvoidDebuff = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.dudLocationMap = New System.Windows.Forms.DomainUpDown()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLocationY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSpell.SuspendLayout()
        CType(Me.numLocationX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numYOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numXOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numScriptFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numScriptInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraInfo.SuspendLayout()
        CType(Me.numZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMagicDefense, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDefense, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMagic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpawnSecs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSprite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDamage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHealth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraDrop.SuspendLayout()
        CType(Me.numCardDrop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numChance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNPCDrop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCalaveras, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.picDeathAnimation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHerb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numIce, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numFire, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbNpcRequired.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label32)
        Me.GroupBox1.Controls.Add(Me.txtSearch)
        Me.GroupBox1.Controls.Add(Me.lstIndex)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(231, 633)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lista de NPCs"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(3, 16)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(47, 13)
        Me.Label32.TabIndex = 5
        Me.Label32.Text = "Nombre:"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(6, 32)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(219, 20)
        Me.txtSearch.TabIndex = 4
        '
        'lstIndex
        '
        Me.lstIndex.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.ItemHeight = 17
        Me.lstIndex.Items.AddRange(New Object() {"0001 Konji"})
        Me.lstIndex.Location = New System.Drawing.Point(6, 58)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(219, 565)
        Me.lstIndex.TabIndex = 1
        '
        'txtAttackSay
        '
        Me.txtAttackSay.Location = New System.Drawing.Point(116, 68)
        Me.txtAttackSay.Name = "txtAttackSay"
        Me.txtAttackSay.Size = New System.Drawing.Size(149, 20)
        Me.txtAttackSay.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkLootShared)
        Me.GroupBox2.Controls.Add(Me.cmbWeakThanValue)
        Me.GroupBox2.Controls.Add(Me.cmbWeakThanType)
        Me.GroupBox2.Controls.Add(Me.chkWorldBoss)
        Me.GroupBox2.Controls.Add(Me.chkNoShade)
        Me.GroupBox2.Controls.Add(Me.numLocation)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.numLocationY)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.chkLootToInventory)
        Me.GroupBox2.Controls.Add(Me.fraSpell)
        Me.GroupBox2.Controls.Add(Me.numLocationX)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.chkStaticDefense)
        Me.GroupBox2.Controls.Add(Me.chkFestival)
        Me.GroupBox2.Controls.Add(Me.chkDummy)
        Me.GroupBox2.Controls.Add(Me.chkClick)
        Me.GroupBox2.Controls.Add(Me.cmbSwitchVariable)
        Me.GroupBox2.Controls.Add(Me.chkLockDirectional)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.cmbSpawnAtDeath)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.numYOffset)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.numXOffset)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.chkInmortal)
        Me.GroupBox2.Controls.Add(Me.cmbRequireVar)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.fraInfo)
        Me.GroupBox2.Controls.Add(Me.fraDrop)
        Me.GroupBox2.Location = New System.Drawing.Point(243, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(811, 662)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "NPC Info"
        '
        'chkLootShared
        '
        Me.chkLootShared.AutoSize = True
        Me.chkLootShared.Location = New System.Drawing.Point(678, 523)
        Me.chkLootShared.Name = "chkLootShared"
        Me.chkLootShared.Size = New System.Drawing.Size(108, 17)
        Me.chkLootShared.TabIndex = 139
        Me.chkLootShared.Text = "Botín Compartido"
        Me.chkLootShared.UseVisualStyleBackColor = True
        '
        'cmbWeakThanValue
        '
        Me.cmbWeakThanValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeakThanValue.FormattingEnabled = True
        Me.cmbWeakThanValue.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbWeakThanValue.Location = New System.Drawing.Point(596, 309)
        Me.cmbWeakThanValue.Name = "cmbWeakThanValue"
        Me.cmbWeakThanValue.Size = New System.Drawing.Size(193, 21)
        Me.cmbWeakThanValue.TabIndex = 138
        '
        'cmbWeakThanType
        '
        Me.cmbWeakThanType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeakThanType.FormattingEnabled = True
        Me.cmbWeakThanType.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbWeakThanType.Location = New System.Drawing.Point(596, 285)
        Me.cmbWeakThanType.Name = "cmbWeakThanType"
        Me.cmbWeakThanType.Size = New System.Drawing.Size(193, 21)
        Me.cmbWeakThanType.TabIndex = 137
        '
        'chkWorldBoss
        '
        Me.chkWorldBoss.AutoSize = True
        Me.chkWorldBoss.Location = New System.Drawing.Point(513, 386)
        Me.chkWorldBoss.Name = "chkWorldBoss"
        Me.chkWorldBoss.Size = New System.Drawing.Size(86, 17)
        Me.chkWorldBoss.TabIndex = 135
        Me.chkWorldBoss.Text = "World Boss?"
        Me.chkWorldBoss.UseVisualStyleBackColor = True
        '
        'chkNoShade
        '
        Me.chkNoShade.AutoSize = True
        Me.chkNoShade.Location = New System.Drawing.Point(648, 563)
        Me.chkNoShade.Name = "chkNoShade"
        Me.chkNoShade.Size = New System.Drawing.Size(80, 17)
        Me.chkNoShade.TabIndex = 134
        Me.chkNoShade.Text = "No Shade?"
        Me.chkNoShade.UseVisualStyleBackColor = True
        '
        'numLocation
        '
        Me.numLocation.Location = New System.Drawing.Point(472, 636)
        Me.numLocation.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numLocation.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numLocation.Name = "numLocation"
        Me.numLocation.Size = New System.Drawing.Size(82, 20)
        Me.numLocation.TabIndex = 133
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(469, 620)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(51, 13)
        Me.Label29.TabIndex = 132
        Me.Label29.Text = "Location:"
        '
        'numLocationY
        '
        Me.numLocationY.Location = New System.Drawing.Point(648, 636)
        Me.numLocationY.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numLocationY.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numLocationY.Name = "numLocationY"
        Me.numLocationY.Size = New System.Drawing.Size(82, 20)
        Me.numLocationY.TabIndex = 131
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(645, 620)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 13)
        Me.Label12.TabIndex = 130
        Me.Label12.Text = "Locación Y:"
        '
        'chkLootToInventory
        '
        Me.chkLootToInventory.AutoSize = True
        Me.chkLootToInventory.Location = New System.Drawing.Point(595, 523)
        Me.chkLootToInventory.Name = "chkLootToInventory"
        Me.chkLootToInventory.Size = New System.Drawing.Size(77, 17)
        Me.chkLootToInventory.TabIndex = 127
        Me.chkLootToInventory.Text = "Auto-Botín"
        Me.chkLootToInventory.UseVisualStyleBackColor = True
        '
        'fraSpell
        '
        Me.fraSpell.Controls.Add(Me.lblSpellNum)
        Me.fraSpell.Controls.Add(Me.lblSpellName)
        Me.fraSpell.Controls.Add(Me.scrlSpellNum)
        Me.fraSpell.Controls.Add(Me.scrlSpell)
        Me.fraSpell.Location = New System.Drawing.Point(603, 413)
        Me.fraSpell.Name = "fraSpell"
        Me.fraSpell.Size = New System.Drawing.Size(185, 76)
        Me.fraSpell.TabIndex = 61
        Me.fraSpell.TabStop = False
        Me.fraSpell.Text = "Spell"
        '
        'lblSpellNum
        '
        Me.lblSpellNum.AutoSize = True
        Me.lblSpellNum.Location = New System.Drawing.Point(7, 54)
        Me.lblSpellNum.Name = "lblSpellNum"
        Me.lblSpellNum.Size = New System.Drawing.Size(41, 13)
        Me.lblSpellNum.TabIndex = 52
        Me.lblSpellNum.Text = "Num: 0"
        '
        'lblSpellName
        '
        Me.lblSpellName.AutoSize = True
        Me.lblSpellName.Location = New System.Drawing.Point(7, 37)
        Me.lblSpellName.Name = "lblSpellName"
        Me.lblSpellName.Size = New System.Drawing.Size(62, 13)
        Me.lblSpellName.TabIndex = 51
        Me.lblSpellName.Text = "Spell: None"
        '
        'scrlSpellNum
        '
        Me.scrlSpellNum.Location = New System.Drawing.Point(65, 52)
        Me.scrlSpellNum.Maximum = 255
        Me.scrlSpellNum.Name = "scrlSpellNum"
        Me.scrlSpellNum.Size = New System.Drawing.Size(111, 15)
        Me.scrlSpellNum.TabIndex = 50
        '
        'scrlSpell
        '
        Me.scrlSpell.LargeChange = 1
        Me.scrlSpell.Location = New System.Drawing.Point(6, 16)
        Me.scrlSpell.Maximum = 10
        ' Mono raises ValueChanged when Minimum passes Value; .NET moves the value silently.
        RemoveHandler Me.scrlSpell.ValueChanged, AddressOf scrlSpell_Scroll
        Me.scrlSpell.Minimum = 1
        AddHandler Me.scrlSpell.ValueChanged, AddressOf scrlSpell_Scroll
        Me.scrlSpell.Name = "scrlSpell"
        Me.scrlSpell.Size = New System.Drawing.Size(172, 15)
        Me.scrlSpell.TabIndex = 11
        Me.scrlSpell.Value = 1
        '
        'numLocationX
        '
        Me.numLocationX.Location = New System.Drawing.Point(560, 636)
        Me.numLocationX.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numLocationX.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numLocationX.Name = "numLocationX"
        Me.numLocationX.Size = New System.Drawing.Size(82, 20)
        Me.numLocationX.TabIndex = 129
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(557, 620)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(64, 13)
        Me.Label28.TabIndex = 128
        Me.Label28.Text = "Locación X:"
        '
        'chkStaticDefense
        '
        Me.chkStaticDefense.AutoSize = True
        Me.chkStaticDefense.Location = New System.Drawing.Point(504, 554)
        Me.chkStaticDefense.Name = "chkStaticDefense"
        Me.chkStaticDefense.Size = New System.Drawing.Size(119, 17)
        Me.chkStaticDefense.TabIndex = 126
        Me.chkStaticDefense.Text = "¿Defensa Estática?"
        Me.chkStaticDefense.UseVisualStyleBackColor = True
        '
        'chkFestival
        '
        Me.chkFestival.AutoSize = True
        Me.chkFestival.Location = New System.Drawing.Point(472, 531)
        Me.chkFestival.Name = "chkFestival"
        Me.chkFestival.Size = New System.Drawing.Size(68, 17)
        Me.chkFestival.TabIndex = 125
        Me.chkFestival.Text = "Festival?"
        Me.chkFestival.UseVisualStyleBackColor = True
        '
        'chkDummy
        '
        Me.chkDummy.AutoSize = True
        Me.chkDummy.Location = New System.Drawing.Point(414, 536)
        Me.chkDummy.Name = "chkDummy"
        Me.chkDummy.Size = New System.Drawing.Size(61, 17)
        Me.chkDummy.TabIndex = 123
        Me.chkDummy.Text = "Dummy"
        Me.chkDummy.UseVisualStyleBackColor = True
        '
        'chkClick
        '
        Me.chkClick.AutoSize = True
        Me.chkClick.Location = New System.Drawing.Point(483, 433)
        Me.chkClick.Name = "chkClick"
        Me.chkClick.Size = New System.Drawing.Size(78, 17)
        Me.chkClick.TabIndex = 121
        Me.chkClick.Text = "Click Npc?"
        Me.chkClick.UseVisualStyleBackColor = True
        '
        'cmbSwitchVariable
        '
        Me.cmbSwitchVariable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSwitchVariable.FormattingEnabled = True
        Me.cmbSwitchVariable.Location = New System.Drawing.Point(559, 586)
        Me.cmbSwitchVariable.Name = "cmbSwitchVariable"
        Me.cmbSwitchVariable.Size = New System.Drawing.Size(136, 21)
        Me.cmbSwitchVariable.TabIndex = 120
        '
        'chkLockDirectional
        '
        Me.chkLockDirectional.AutoSize = True
        Me.chkLockDirectional.Location = New System.Drawing.Point(595, 336)
        Me.chkLockDirectional.Name = "chkLockDirectional"
        Me.chkLockDirectional.Size = New System.Drawing.Size(116, 17)
        Me.chkLockDirectional.TabIndex = 113
        Me.chkLockDirectional.Text = "Bloquear Dirección"
        Me.chkLockDirectional.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(556, 570)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(77, 13)
        Me.Label27.TabIndex = 119
        Me.Label27.Text = "Set Player Var:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbSpawnAtDeath
        '
        Me.cmbSpawnAtDeath.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpawnAtDeath.FormattingEnabled = True
        Me.cmbSpawnAtDeath.Items.AddRange(New Object() {"None", "Gumby's slime", "Fire"})
        Me.cmbSpawnAtDeath.Location = New System.Drawing.Point(414, 586)
        Me.cmbSpawnAtDeath.Name = "cmbSpawnAtDeath"
        Me.cmbSpawnAtDeath.Size = New System.Drawing.Size(136, 21)
        Me.cmbSpawnAtDeath.TabIndex = 116
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(411, 570)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(87, 13)
        Me.Label26.TabIndex = 115
        Me.Label26.Text = "Spawn at Death:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'numYOffset
        '
        Me.numYOffset.Location = New System.Drawing.Point(502, 508)
        Me.numYOffset.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numYOffset.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numYOffset.Name = "numYOffset"
        Me.numYOffset.Size = New System.Drawing.Size(82, 20)
        Me.numYOffset.TabIndex = 102
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(499, 492)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(48, 13)
        Me.Label21.TabIndex = 101
        Me.Label21.Text = "Y Offset:"
        '
        'numXOffset
        '
        Me.numXOffset.Location = New System.Drawing.Point(414, 508)
        Me.numXOffset.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numXOffset.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numXOffset.Name = "numXOffset"
        Me.numXOffset.Size = New System.Drawing.Size(82, 20)
        Me.numXOffset.TabIndex = 100
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(411, 492)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(48, 13)
        Me.Label20.TabIndex = 99
        Me.Label20.Text = "X Offset:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label34)
        Me.GroupBox3.Controls.Add(Me.numScriptFrame)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.txtScriptVariable)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.numScriptInterval)
        Me.GroupBox3.Controls.Add(Me.cmbScript)
        Me.GroupBox3.Controls.Add(Me.btnDelScript)
        Me.GroupBox3.Controls.Add(Me.btnAddScript)
        Me.GroupBox3.Controls.Add(Me.lstScriptList)
        Me.GroupBox3.Controls.Add(Me.chkScript)
        Me.GroupBox3.Location = New System.Drawing.Point(590, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(205, 266)
        Me.GroupBox3.TabIndex = 92
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Script Editor"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(82, 19)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(39, 13)
        Me.Label34.TabIndex = 137
        Me.Label34.Text = "Frame:"
        '
        'numScriptFrame
        '
        Me.numScriptFrame.Location = New System.Drawing.Point(125, 16)
        Me.numScriptFrame.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.numScriptFrame.Name = "numScriptFrame"
        Me.numScriptFrame.Size = New System.Drawing.Size(74, 20)
        Me.numScriptFrame.TabIndex = 104
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 204)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(48, 13)
        Me.Label19.TabIndex = 103
        Me.Label19.Text = "Variable:"
        '
        'txtScriptVariable
        '
        Me.txtScriptVariable.Location = New System.Drawing.Point(54, 201)
        Me.txtScriptVariable.Name = "txtScriptVariable"
        Me.txtScriptVariable.Size = New System.Drawing.Size(145, 20)
        Me.txtScriptVariable.TabIndex = 102
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 177)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(45, 13)
        Me.Label18.TabIndex = 101
        Me.Label18.Text = "Interval:"
        '
        'numScriptInterval
        '
        Me.numScriptInterval.Location = New System.Drawing.Point(54, 175)
        Me.numScriptInterval.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.numScriptInterval.Name = "numScriptInterval"
        Me.numScriptInterval.Size = New System.Drawing.Size(145, 20)
        Me.numScriptInterval.TabIndex = 100
        '
        'cmbScript
        '
        Me.cmbScript.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScript.FormattingEnabled = True
        Me.cmbScript.Items.AddRange(New Object() {"Attack on sight", "Attack when attacked", "Friendly", "Shop keeper", "Guard"})
        Me.cmbScript.Location = New System.Drawing.Point(6, 151)
        Me.cmbScript.Name = "cmbScript"
        Me.cmbScript.Size = New System.Drawing.Size(193, 21)
        Me.cmbScript.TabIndex = 99
        '
        'btnDelScript
        '
        Me.btnDelScript.Location = New System.Drawing.Point(104, 227)
        Me.btnDelScript.Name = "btnDelScript"
        Me.btnDelScript.Size = New System.Drawing.Size(95, 23)
        Me.btnDelScript.TabIndex = 98
        Me.btnDelScript.Text = "Delete"
        Me.btnDelScript.UseVisualStyleBackColor = True
        '
        'btnAddScript
        '
        Me.btnAddScript.Location = New System.Drawing.Point(5, 227)
        Me.btnAddScript.Name = "btnAddScript"
        Me.btnAddScript.Size = New System.Drawing.Size(96, 23)
        Me.btnAddScript.TabIndex = 97
        Me.btnAddScript.Text = "Add"
        Me.btnAddScript.UseVisualStyleBackColor = True
        '
        'lstScriptList
        '
        Me.lstScriptList.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstScriptList.FormattingEnabled = True
        Me.lstScriptList.ItemHeight = 17
        Me.lstScriptList.Location = New System.Drawing.Point(6, 39)
        Me.lstScriptList.Name = "lstScriptList"
        Me.lstScriptList.Size = New System.Drawing.Size(193, 106)
        Me.lstScriptList.TabIndex = 94
        '
        'chkScript
        '
        Me.chkScript.AutoSize = True
        Me.chkScript.Location = New System.Drawing.Point(6, 19)
        Me.chkScript.Name = "chkScript"
        Me.chkScript.Size = New System.Drawing.Size(53, 17)
        Me.chkScript.TabIndex = 97
        Me.chkScript.Text = "Script"
        Me.chkScript.UseVisualStyleBackColor = True
        '
        'chkInmortal
        '
        Me.chkInmortal.AutoSize = True
        Me.chkInmortal.Location = New System.Drawing.Point(414, 433)
        Me.chkInmortal.Name = "chkInmortal"
        Me.chkInmortal.Size = New System.Drawing.Size(63, 17)
        Me.chkInmortal.TabIndex = 87
        Me.chkInmortal.Text = "Inmortal"
        Me.chkInmortal.UseVisualStyleBackColor = True
        '
        'cmbRequireVar
        '
        Me.cmbRequireVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRequireVar.FormattingEnabled = True
        Me.cmbRequireVar.Location = New System.Drawing.Point(414, 406)
        Me.cmbRequireVar.Name = "cmbRequireVar"
        Me.cmbRequireVar.Size = New System.Drawing.Size(136, 21)
        Me.cmbRequireVar.TabIndex = 84
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(411, 390)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(105, 13)
        Me.Label11.TabIndex = 83
        Me.Label11.Text = "PlayerVar  Condition:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fraInfo
        '
        Me.fraInfo.Controls.Add(Me.cmbProjectile)
        Me.fraInfo.Controls.Add(Me.Label31)
        Me.fraInfo.Controls.Add(Me.cmbType)
        Me.fraInfo.Controls.Add(Me.Label30)
        Me.fraInfo.Controls.Add(Me.numZoom)
        Me.fraInfo.Controls.Add(Me.lblZoom)
        Me.fraInfo.Controls.Add(Me.numMagicDefense)
        Me.fraInfo.Controls.Add(Me.chkList)
        Me.fraInfo.Controls.Add(Me.Label25)
        Me.fraInfo.Controls.Add(Me.cmbConditions)
        Me.fraInfo.Controls.Add(Me.numDefense)
        Me.fraInfo.Controls.Add(Me.lblDefense)
        Me.fraInfo.Controls.Add(Me.Label22)
        Me.fraInfo.Controls.Add(Me.numMagic)
        Me.fraInfo.Controls.Add(Me.cmbPathfinding)
        Me.fraInfo.Controls.Add(Me.lblMagic)
        Me.fraInfo.Controls.Add(Me.txtAttackSay)
        Me.fraInfo.Controls.Add(Me.numRange)
        Me.fraInfo.Controls.Add(Me.numSpawnSecs)
        Me.fraInfo.Controls.Add(Me.cmbAnimation)
        Me.fraInfo.Controls.Add(Me.picSprite)
        Me.fraInfo.Controls.Add(Me.btnDelQuest)
        Me.fraInfo.Controls.Add(Me.cmbQuestList)
        Me.fraInfo.Controls.Add(Me.btnAddQuest)
        Me.fraInfo.Controls.Add(Me.chkNoName)
        Me.fraInfo.Controls.Add(Me.numExp)
        Me.fraInfo.Controls.Add(Me.PictureBox1)
        Me.fraInfo.Controls.Add(Me.lstQuestList)
        Me.fraInfo.Controls.Add(Me.txtName)
        Me.fraInfo.Controls.Add(Me.Label1)
        Me.fraInfo.Controls.Add(Me.Label2)
        Me.fraInfo.Controls.Add(Me.txtLevel)
        Me.fraInfo.Controls.Add(Me.Label17)
        Me.fraInfo.Controls.Add(Me.lblRange)
        Me.fraInfo.Controls.Add(Me.cmbLight)
        Me.fraInfo.Controls.Add(Me.Label10)
        Me.fraInfo.Controls.Add(Me.numDamage)
        Me.fraInfo.Controls.Add(Me.Label8)
        Me.fraInfo.Controls.Add(Me.lblCondition)
        Me.fraInfo.Controls.Add(Me.numHealth)
        Me.fraInfo.Controls.Add(Me.Label5)
        Me.fraInfo.Controls.Add(Me.Label9)
        Me.fraInfo.Controls.Add(Me.Label6)
        Me.fraInfo.Controls.Add(Me.lblSprite)
        Me.fraInfo.Controls.Add(Me.scrlSprite)
        Me.fraInfo.Controls.Add(Me.cmbBehaviour)
        Me.fraInfo.Controls.Add(Me.lblMoveSpeed)
        Me.fraInfo.Controls.Add(Me.Label3)
        Me.fraInfo.Controls.Add(Me.scrlMoveSpeed)
        Me.fraInfo.Controls.Add(Me.lblAnimation)
        Me.fraInfo.Controls.Add(Me.Label4)
        Me.fraInfo.Controls.Add(Me.cmbCategory)
        Me.fraInfo.Location = New System.Drawing.Point(6, 15)
        Me.fraInfo.Name = "fraInfo"
        Me.fraInfo.Size = New System.Drawing.Size(578, 356)
        Me.fraInfo.TabIndex = 72
        Me.fraInfo.TabStop = False
        Me.fraInfo.Text = "Información"
        '
        'cmbProjectile
        '
        Me.cmbProjectile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProjectile.FormattingEnabled = True
        Me.cmbProjectile.Items.AddRange(New Object() {"Agressive", "Attack when attacked", "Friendly", "Shop keeper", "Guard", "Follower", "Script", "Insect"})
        Me.cmbProjectile.Location = New System.Drawing.Point(6, 330)
        Me.cmbProjectile.Name = "cmbProjectile"
        Me.cmbProjectile.Size = New System.Drawing.Size(107, 21)
        Me.cmbProjectile.TabIndex = 139
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(3, 315)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(53, 13)
        Me.Label31.TabIndex = 138
        Me.Label31.Text = "Projectile:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Items.AddRange(New Object() {"Agressive", "Attack when attacked", "Friendly", "Shop keeper", "Guard", "Follower", "Script", "Insect"})
        Me.cmbType.Location = New System.Drawing.Point(6, 294)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(107, 21)
        Me.cmbType.TabIndex = 137
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(3, 278)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(34, 13)
        Me.Label30.TabIndex = 136
        Me.Label30.Text = "Type:"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'numZoom
        '
        Me.numZoom.Location = New System.Drawing.Point(271, 68)
        Me.numZoom.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numZoom.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numZoom.Name = "numZoom"
        Me.numZoom.Size = New System.Drawing.Size(65, 20)
        Me.numZoom.TabIndex = 135
        '
        'lblZoom
        '
        Me.lblZoom.AutoSize = True
        Me.lblZoom.Location = New System.Drawing.Point(268, 52)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(37, 13)
        Me.lblZoom.TabIndex = 134
        Me.lblZoom.Text = "Zoom:"
        '
        'numMagicDefense
        '
        Me.numMagicDefense.Location = New System.Drawing.Point(229, 330)
        Me.numMagicDefense.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numMagicDefense.Name = "numMagicDefense"
        Me.numMagicDefense.Size = New System.Drawing.Size(104, 20)
        Me.numMagicDefense.TabIndex = 108
        '
        'chkList
        '
        Me.chkList.FormattingEnabled = True
        Me.chkList.Items.AddRange(New Object() {"Day", "Night", "Boss", "Loop", "Static", "Show Name", "ReqVar True"})
        Me.chkList.Location = New System.Drawing.Point(459, 16)
        Me.chkList.Name = "chkList"
        Me.chkList.Size = New System.Drawing.Size(104, 109)
        Me.chkList.TabIndex = 73
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(226, 314)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(82, 13)
        Me.Label25.TabIndex = 107
        Me.Label25.Text = "Magic Defense:"
        '
        'cmbConditions
        '
        Me.cmbConditions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConditions.FormattingEnabled = True
        Me.cmbConditions.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbConditions.Location = New System.Drawing.Point(116, 137)
        Me.cmbConditions.Name = "cmbConditions"
        Me.cmbConditions.Size = New System.Drawing.Size(220, 21)
        Me.cmbConditions.TabIndex = 106
        '
        'numDefense
        '
        Me.numDefense.Location = New System.Drawing.Point(116, 330)
        Me.numDefense.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numDefense.Name = "numDefense"
        Me.numDefense.Size = New System.Drawing.Size(104, 20)
        Me.numDefense.TabIndex = 87
        '
        'lblDefense
        '
        Me.lblDefense.AutoSize = True
        Me.lblDefense.Location = New System.Drawing.Point(113, 314)
        Me.lblDefense.Name = "lblDefense"
        Me.lblDefense.Size = New System.Drawing.Size(50, 13)
        Me.lblDefense.TabIndex = 86
        Me.lblDefense.Text = "Defense:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(3, 121)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(63, 13)
        Me.Label22.TabIndex = 105
        Me.Label22.Text = "Pathfinding:"
        '
        'numMagic
        '
        Me.numMagic.Location = New System.Drawing.Point(229, 294)
        Me.numMagic.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numMagic.Name = "numMagic"
        Me.numMagic.Size = New System.Drawing.Size(104, 20)
        Me.numMagic.TabIndex = 85
        '
        'cmbPathfinding
        '
        Me.cmbPathfinding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPathfinding.FormattingEnabled = True
        Me.cmbPathfinding.Items.AddRange(New Object() {"A*", "Eclipse", "Loop"})
        Me.cmbPathfinding.Location = New System.Drawing.Point(6, 137)
        Me.cmbPathfinding.Name = "cmbPathfinding"
        Me.cmbPathfinding.Size = New System.Drawing.Size(104, 21)
        Me.cmbPathfinding.TabIndex = 104
        '
        'lblMagic
        '
        Me.lblMagic.AutoSize = True
        Me.lblMagic.Location = New System.Drawing.Point(226, 278)
        Me.lblMagic.Name = "lblMagic"
        Me.lblMagic.Size = New System.Drawing.Size(39, 13)
        Me.lblMagic.TabIndex = 84
        Me.lblMagic.Text = "Magic:"
        '
        'numRange
        '
        Me.numRange.BackColor = System.Drawing.Color.White
        Me.numRange.Location = New System.Drawing.Point(229, 257)
        Me.numRange.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numRange.Name = "numRange"
        Me.numRange.Size = New System.Drawing.Size(107, 20)
        Me.numRange.TabIndex = 75
        '
        'numSpawnSecs
        '
        Me.numSpawnSecs.Location = New System.Drawing.Point(229, 177)
        Me.numSpawnSecs.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numSpawnSecs.Name = "numSpawnSecs"
        Me.numSpawnSecs.Size = New System.Drawing.Size(107, 20)
        Me.numSpawnSecs.TabIndex = 73
        '
        'cmbAnimation
        '
        Me.cmbAnimation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnimation.FormattingEnabled = True
        Me.cmbAnimation.Location = New System.Drawing.Point(229, 215)
        Me.cmbAnimation.Name = "cmbAnimation"
        Me.cmbAnimation.Size = New System.Drawing.Size(107, 21)
        Me.cmbAnimation.TabIndex = 72
        '
        'picSprite
        '
        Me.picSprite.BackColor = System.Drawing.Color.Gainsboro
        Me.picSprite.Location = New System.Drawing.Point(9, 19)
        Me.picSprite.Name = "picSprite"
        Me.picSprite.Size = New System.Drawing.Size(96, 96)
        Me.picSprite.TabIndex = 8
        Me.picSprite.TabStop = False
        '
        'btnDelQuest
        '
        Me.btnDelQuest.Location = New System.Drawing.Point(459, 273)
        Me.btnDelQuest.Name = "btnDelQuest"
        Me.btnDelQuest.Size = New System.Drawing.Size(102, 41)
        Me.btnDelQuest.TabIndex = 95
        Me.btnDelQuest.Text = "Delete"
        Me.btnDelQuest.UseVisualStyleBackColor = True
        '
        'cmbQuestList
        '
        Me.cmbQuestList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQuestList.FormattingEnabled = True
        Me.cmbQuestList.Items.AddRange(New Object() {"Attack on sight", "Attack when attacked", "Friendly", "Shop keeper", "Guard"})
        Me.cmbQuestList.Location = New System.Drawing.Point(342, 137)
        Me.cmbQuestList.Name = "cmbQuestList"
        Me.cmbQuestList.Size = New System.Drawing.Size(220, 21)
        Me.cmbQuestList.TabIndex = 96
        '
        'btnAddQuest
        '
        Me.btnAddQuest.Location = New System.Drawing.Point(341, 273)
        Me.btnAddQuest.Name = "btnAddQuest"
        Me.btnAddQuest.Size = New System.Drawing.Size(102, 41)
        Me.btnAddQuest.TabIndex = 94
        Me.btnAddQuest.Text = "Add"
        Me.btnAddQuest.UseVisualStyleBackColor = True
        '
        'chkNoName
        '
        Me.chkNoName.AutoSize = True
        Me.chkNoName.Location = New System.Drawing.Point(341, 33)
        Me.chkNoName.Name = "chkNoName"
        Me.chkNoName.Size = New System.Drawing.Size(60, 17)
        Me.chkNoName.TabIndex = 98
        Me.chkNoName.Text = "Ocultar"
        Me.chkNoName.UseVisualStyleBackColor = True
        '
        'numExp
        '
        Me.numExp.Location = New System.Drawing.Point(116, 177)
        Me.numExp.Maximum = New Decimal(New Integer() {250000, 0, 0, 0})
        Me.numExp.Name = "numExp"
        Me.numExp.Size = New System.Drawing.Size(107, 20)
        Me.numExp.TabIndex = 71
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(6, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(102, 102)
        Me.PictureBox1.TabIndex = 70
        Me.PictureBox1.TabStop = False
        '
        'lstQuestList
        '
        Me.lstQuestList.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstQuestList.FormattingEnabled = True
        Me.lstQuestList.ItemHeight = 17
        Me.lstQuestList.Location = New System.Drawing.Point(342, 161)
        Me.lstQuestList.Name = "lstQuestList"
        Me.lstQuestList.Size = New System.Drawing.Size(219, 106)
        Me.lstQuestList.TabIndex = 93
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(116, 30)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(220, 20)
        Me.txtName.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(113, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nombre:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(113, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Say:"
        '
        'txtLevel
        '
        Me.txtLevel.Location = New System.Drawing.Point(6, 257)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.Size = New System.Drawing.Size(104, 20)
        Me.txtLevel.TabIndex = 55
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(339, 314)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(33, 13)
        Me.Label17.TabIndex = 89
        Me.Label17.Text = "Light:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRange
        '
        Me.lblRange.AutoSize = True
        Me.lblRange.Location = New System.Drawing.Point(226, 239)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(45, 13)
        Me.lblRange.TabIndex = 5
        Me.lblRange.Text = "Range: "
        '
        'cmbLight
        '
        Me.cmbLight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLight.FormattingEnabled = True
        Me.cmbLight.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbLight.Location = New System.Drawing.Point(342, 330)
        Me.cmbLight.Name = "cmbLight"
        Me.cmbLight.Size = New System.Drawing.Size(107, 21)
        Me.cmbLight.TabIndex = 88
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 239)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(36, 13)
        Me.Label10.TabIndex = 56
        Me.Label10.Text = "Level:"
        '
        'numDamage
        '
        Me.numDamage.Location = New System.Drawing.Point(116, 294)
        Me.numDamage.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numDamage.Name = "numDamage"
        Me.numDamage.Size = New System.Drawing.Size(104, 20)
        Me.numDamage.TabIndex = 65
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(226, 161)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Reaparición:"
        '
        'lblCondition
        '
        Me.lblCondition.AutoSize = True
        Me.lblCondition.Location = New System.Drawing.Point(113, 121)
        Me.lblCondition.Name = "lblCondition"
        Me.lblCondition.Size = New System.Drawing.Size(54, 13)
        Me.lblCondition.TabIndex = 81
        Me.lblCondition.Text = "Condition:"
        '
        'numHealth
        '
        Me.numHealth.Location = New System.Drawing.Point(6, 176)
        Me.numHealth.Maximum = New Decimal(New Integer() {5000000, 0, 0, 0})
        Me.numHealth.Name = "numHealth"
        Me.numHealth.Size = New System.Drawing.Size(104, 20)
        Me.numHealth.TabIndex = 66
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 161)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "Health:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(113, 278)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(50, 13)
        Me.Label9.TabIndex = 54
        Me.Label9.Text = "Damage:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(113, 162)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "Experiencia:"
        '
        'lblSprite
        '
        Me.lblSprite.AutoSize = True
        Me.lblSprite.Location = New System.Drawing.Point(113, 98)
        Me.lblSprite.Name = "lblSprite"
        Me.lblSprite.Size = New System.Drawing.Size(46, 13)
        Me.lblSprite.TabIndex = 4
        Me.lblSprite.Text = "Sprite: 0"
        '
        'scrlSprite
        '
        Me.scrlSprite.LargeChange = 1
        Me.scrlSprite.Location = New System.Drawing.Point(164, 97)
        Me.scrlSprite.Maximum = 200
        Me.scrlSprite.Name = "scrlSprite"
        Me.scrlSprite.Size = New System.Drawing.Size(172, 20)
        Me.scrlSprite.TabIndex = 6
        '
        'cmbBehaviour
        '
        Me.cmbBehaviour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBehaviour.FormattingEnabled = True
        Me.cmbBehaviour.Items.AddRange(New Object() {"Agressive", "Attack when attacked", "Friendly", "Shop keeper", "Guard", "Follower", "Script", "Insect"})
        Me.cmbBehaviour.Location = New System.Drawing.Point(116, 215)
        Me.cmbBehaviour.Name = "cmbBehaviour"
        Me.cmbBehaviour.Size = New System.Drawing.Size(107, 21)
        Me.cmbBehaviour.TabIndex = 38
        '
        'lblMoveSpeed
        '
        Me.lblMoveSpeed.AutoSize = True
        Me.lblMoveSpeed.Location = New System.Drawing.Point(3, 200)
        Me.lblMoveSpeed.Name = "lblMoveSpeed"
        Me.lblMoveSpeed.Size = New System.Drawing.Size(90, 13)
        Me.lblMoveSpeed.TabIndex = 80
        Me.lblMoveSpeed.Text = "MoveSpeed: 0ms"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(113, 199)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Comportamiento:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'scrlMoveSpeed
        '
        Me.scrlMoveSpeed.LargeChange = 100
        Me.scrlMoveSpeed.Location = New System.Drawing.Point(6, 215)
        Me.scrlMoveSpeed.Maximum = 1000
        Me.scrlMoveSpeed.Name = "scrlMoveSpeed"
        Me.scrlMoveSpeed.Size = New System.Drawing.Size(104, 21)
        Me.scrlMoveSpeed.SmallChange = 100
        Me.scrlMoveSpeed.TabIndex = 79
        '
        'lblAnimation
        '
        Me.lblAnimation.AutoSize = True
        Me.lblAnimation.Location = New System.Drawing.Point(226, 199)
        Me.lblAnimation.Name = "lblAnimation"
        Me.lblAnimation.Size = New System.Drawing.Size(56, 13)
        Me.lblAnimation.TabIndex = 44
        Me.lblAnimation.Text = "Animation:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(113, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Categoria:"
        '
        'cmbCategory
        '
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbCategory.Location = New System.Drawing.Point(116, 256)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(107, 21)
        Me.cmbCategory.TabIndex = 39
        '
        'fraDrop
        '
        Me.fraDrop.Controls.Add(Me.btnRemoveDrop)
        Me.fraDrop.Controls.Add(Me.btnDown)
        Me.fraDrop.Controls.Add(Me.btnUp)
        Me.fraDrop.Controls.Add(Me.lstDrop)
        Me.fraDrop.Controls.Add(Me.Label15)
        Me.fraDrop.Controls.Add(Me.Label16)
        Me.fraDrop.Controls.Add(Me.cmbCardNum)
        Me.fraDrop.Controls.Add(Me.numCardDrop)
        Me.fraDrop.Controls.Add(Me.Label14)
        Me.fraDrop.Controls.Add(Me.cmbItem)
        Me.fraDrop.Controls.Add(Me.numChance)
        Me.fraDrop.Controls.Add(Me.numValue)
        Me.fraDrop.Controls.Add(Me.picNPCDrop)
        Me.fraDrop.Controls.Add(Me.PictureBox3)
        Me.fraDrop.Controls.Add(Me.lblValue)
        Me.fraDrop.Controls.Add(Me.Label7)
        Me.fraDrop.Controls.Add(Me.numCalaveras)
        Me.fraDrop.Controls.Add(Me.Label23)
        Me.fraDrop.Location = New System.Drawing.Point(6, 372)
        Me.fraDrop.Name = "fraDrop"
        Me.fraDrop.Size = New System.Drawing.Size(402, 284)
        Me.fraDrop.TabIndex = 47
        Me.fraDrop.TabStop = False
        Me.fraDrop.Text = "Drop"
        '
        'btnRemoveDrop
        '
        Me.btnRemoveDrop.Location = New System.Drawing.Point(251, 215)
        Me.btnRemoveDrop.Name = "btnRemoveDrop"
        Me.btnRemoveDrop.Size = New System.Drawing.Size(117, 25)
        Me.btnRemoveDrop.TabIndex = 110
        Me.btnRemoveDrop.Text = "Quitar"
        Me.btnRemoveDrop.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Location = New System.Drawing.Point(129, 215)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(117, 25)
        Me.btnDown.TabIndex = 109
        Me.btnDown.Text = "Abajo"
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(6, 215)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(117, 25)
        Me.btnUp.TabIndex = 108
        Me.btnUp.Text = "Arriba"
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'lstDrop
        '
        Me.lstDrop.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDrop.FormattingEnabled = True
        Me.lstDrop.ItemHeight = 17
        Me.lstDrop.Items.AddRange(New Object() {"0001 Konji"})
        Me.lstDrop.Location = New System.Drawing.Point(6, 17)
        Me.lstDrop.Name = "lstDrop"
        Me.lstDrop.Size = New System.Drawing.Size(385, 157)
        Me.lstDrop.TabIndex = 79
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(275, 241)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 13)
        Me.Label15.TabIndex = 85
        Me.Label15.Text = "Card Chance:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(72, 241)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(32, 13)
        Me.Label16.TabIndex = 84
        Me.Label16.Text = "Card:"
        '
        'cmbCardNum
        '
        Me.cmbCardNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCardNum.FormattingEnabled = True
        Me.cmbCardNum.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbCardNum.Location = New System.Drawing.Point(75, 257)
        Me.cmbCardNum.Name = "cmbCardNum"
        Me.cmbCardNum.Size = New System.Drawing.Size(197, 21)
        Me.cmbCardNum.TabIndex = 83
        '
        'numCardDrop
        '
        Me.numCardDrop.BackColor = System.Drawing.Color.White
        Me.numCardDrop.Location = New System.Drawing.Point(278, 257)
        Me.numCardDrop.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numCardDrop.Name = "numCardDrop"
        Me.numCardDrop.Size = New System.Drawing.Size(113, 20)
        Me.numCardDrop.TabIndex = 82
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 176)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(30, 13)
        Me.Label14.TabIndex = 80
        Me.Label14.Text = "Item:"
        '
        'cmbItem
        '
        Me.cmbItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItem.FormattingEnabled = True
        Me.cmbItem.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbItem.Location = New System.Drawing.Point(6, 191)
        Me.cmbItem.Name = "cmbItem"
        Me.cmbItem.Size = New System.Drawing.Size(204, 21)
        Me.cmbItem.TabIndex = 76
        '
        'numChance
        '
        Me.numChance.BackColor = System.Drawing.Color.White
        Me.numChance.Location = New System.Drawing.Point(286, 192)
        Me.numChance.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numChance.Name = "numChance"
        Me.numChance.Size = New System.Drawing.Size(63, 20)
        Me.numChance.TabIndex = 79
        '
        'numValue
        '
        Me.numValue.BackColor = System.Drawing.Color.White
        Me.numValue.Location = New System.Drawing.Point(216, 192)
        Me.numValue.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numValue.Name = "numValue"
        Me.numValue.Size = New System.Drawing.Size(66, 20)
        Me.numValue.TabIndex = 78
        '
        'picNPCDrop
        '
        Me.picNPCDrop.BackColor = System.Drawing.Color.Gainsboro
        Me.picNPCDrop.Location = New System.Drawing.Point(356, 180)
        Me.picNPCDrop.Name = "picNPCDrop"
        Me.picNPCDrop.Size = New System.Drawing.Size(32, 32)
        Me.picNPCDrop.TabIndex = 76
        Me.picNPCDrop.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Location = New System.Drawing.Point(353, 177)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(38, 38)
        Me.PictureBox3.TabIndex = 77
        Me.PictureBox3.TabStop = False
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(213, 176)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(37, 13)
        Me.lblValue.TabIndex = 6
        Me.lblValue.Text = "Value:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(283, 176)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(47, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Chance:"
        '
        'numCalaveras
        '
        Me.numCalaveras.Location = New System.Drawing.Point(6, 258)
        Me.numCalaveras.Maximum = New Decimal(New Integer() {50000, 0, 0, 0})
        Me.numCalaveras.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numCalaveras.Name = "numCalaveras"
        Me.numCalaveras.Size = New System.Drawing.Size(63, 20)
        Me.numCalaveras.TabIndex = 107
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(3, 241)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(38, 13)
        Me.Label23.TabIndex = 106
        Me.Label23.Text = "Skulls:"
        '
        'chkDojo
        '
        Me.chkDojo.AutoSize = True
        Me.chkDojo.Location = New System.Drawing.Point(1235, 550)
        Me.chkDojo.Name = "chkDojo"
        Me.chkDojo.Size = New System.Drawing.Size(54, 17)
        Me.chkDojo.TabIndex = 124
        Me.chkDojo.Text = "Dojo?"
        Me.chkDojo.UseVisualStyleBackColor = True
        '
        'chkMount
        '
        Me.chkMount.AutoSize = True
        Me.chkMount.Location = New System.Drawing.Point(1241, 498)
        Me.chkMount.Name = "chkMount"
        Me.chkMount.Size = New System.Drawing.Size(62, 17)
        Me.chkMount.TabIndex = 122
        Me.chkMount.Text = "Mount?"
        Me.chkMount.UseVisualStyleBackColor = True
        '
        'chkMasterSkill
        '
        Me.chkMasterSkill.AutoSize = True
        Me.chkMasterSkill.Location = New System.Drawing.Point(1215, 461)
        Me.chkMasterSkill.Name = "chkMasterSkill"
        Me.chkMasterSkill.Size = New System.Drawing.Size(69, 17)
        Me.chkMasterSkill.TabIndex = 118
        Me.chkMasterSkill.Text = "Mastery?"
        Me.chkMasterSkill.UseVisualStyleBackColor = True
        '
        'chkBlacksmith
        '
        Me.chkBlacksmith.AutoSize = True
        Me.chkBlacksmith.Location = New System.Drawing.Point(1158, 550)
        Me.chkBlacksmith.Name = "chkBlacksmith"
        Me.chkBlacksmith.Size = New System.Drawing.Size(77, 17)
        Me.chkBlacksmith.TabIndex = 117
        Me.chkBlacksmith.Text = "Blacksmith"
        Me.chkBlacksmith.UseVisualStyleBackColor = True
        '
        'chkChest
        '
        Me.chkChest.AutoSize = True
        Me.chkChest.Location = New System.Drawing.Point(1215, 479)
        Me.chkChest.Name = "chkChest"
        Me.chkChest.Size = New System.Drawing.Size(59, 17)
        Me.chkChest.TabIndex = 114
        Me.chkChest.Text = "Chest?"
        Me.chkChest.UseVisualStyleBackColor = True
        '
        'chkNotBasicAttack
        '
        Me.chkNotBasicAttack.AutoSize = True
        Me.chkNotBasicAttack.Location = New System.Drawing.Point(1134, 529)
        Me.chkNotBasicAttack.Name = "chkNotBasicAttack"
        Me.chkNotBasicAttack.Size = New System.Drawing.Size(112, 17)
        Me.chkNotBasicAttack.TabIndex = 112
        Me.chkNotBasicAttack.Text = "Not Basic Attack?"
        Me.chkNotBasicAttack.UseVisualStyleBackColor = True
        '
        'cmbAchievements
        '
        Me.cmbAchievements.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAchievements.FormattingEnabled = True
        Me.cmbAchievements.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbAchievements.Location = New System.Drawing.Point(1059, 439)
        Me.cmbAchievements.Name = "cmbAchievements"
        Me.cmbAchievements.Size = New System.Drawing.Size(185, 21)
        Me.cmbAchievements.TabIndex = 111
        '
        'cmbTileEffect
        '
        Me.cmbTileEffect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTileEffect.FormattingEnabled = True
        Me.cmbTileEffect.Items.AddRange(New Object() {"None", "Gumby's slime", "Fire", "Spell", "Teleport"})
        Me.cmbTileEffect.Location = New System.Drawing.Point(1067, 596)
        Me.cmbTileEffect.Name = "cmbTileEffect"
        Me.cmbTileEffect.Size = New System.Drawing.Size(136, 21)
        Me.cmbTileEffect.TabIndex = 110
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(1064, 580)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(35, 13)
        Me.Label24.TabIndex = 109
        Me.Label24.Text = "Slime:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkEvent
        '
        Me.chkEvent.AutoSize = True
        Me.chkEvent.Location = New System.Drawing.Point(1059, 529)
        Me.chkEvent.Name = "chkEvent"
        Me.chkEvent.Size = New System.Drawing.Size(54, 17)
        Me.chkEvent.TabIndex = 108
        Me.chkEvent.Text = "Event"
        Me.chkEvent.UseVisualStyleBackColor = True
        '
        'chkIgnoreDamage
        '
        Me.chkIgnoreDamage.AutoSize = True
        Me.chkIgnoreDamage.Location = New System.Drawing.Point(1134, 506)
        Me.chkIgnoreDamage.Name = "chkIgnoreDamage"
        Me.chkIgnoreDamage.Size = New System.Drawing.Size(105, 17)
        Me.chkIgnoreDamage.TabIndex = 103
        Me.chkIgnoreDamage.Text = "Ignore Damage?"
        Me.chkIgnoreDamage.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.dudDeathAnimation)
        Me.GroupBox4.Controls.Add(Me.picDeathAnimation)
        Me.GroupBox4.Controls.Add(Me.PictureBox4)
        Me.GroupBox4.Controls.Add(Me.lblDieAnim)
        Me.GroupBox4.Controls.Add(Me.txtAttackSound)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Location = New System.Drawing.Point(1059, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(299, 123)
        Me.GroupBox4.TabIndex = 78
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Die Animation"
        '
        'dudDeathAnimation
        '
        Me.dudDeathAnimation.Items.Add("test")
        Me.dudDeathAnimation.Items.Add("test")
        Me.dudDeathAnimation.Location = New System.Drawing.Point(6, 29)
        Me.dudDeathAnimation.Name = "dudDeathAnimation"
        Me.dudDeathAnimation.Size = New System.Drawing.Size(170, 20)
        Me.dudDeathAnimation.TabIndex = 138
        Me.dudDeathAnimation.Text = "None"
        '
        'picDeathAnimation
        '
        Me.picDeathAnimation.BackColor = System.Drawing.Color.Gainsboro
        Me.picDeathAnimation.Location = New System.Drawing.Point(194, 16)
        Me.picDeathAnimation.Name = "picDeathAnimation"
        Me.picDeathAnimation.Size = New System.Drawing.Size(96, 96)
        Me.picDeathAnimation.TabIndex = 76
        Me.picDeathAnimation.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Location = New System.Drawing.Point(191, 13)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(102, 102)
        Me.PictureBox4.TabIndex = 77
        Me.PictureBox4.TabStop = False
        '
        'lblDieAnim
        '
        Me.lblDieAnim.AutoSize = True
        Me.lblDieAnim.Location = New System.Drawing.Point(3, 13)
        Me.lblDieAnim.Name = "lblDieAnim"
        Me.lblDieAnim.Size = New System.Drawing.Size(52, 13)
        Me.lblDieAnim.TabIndex = 49
        Me.lblDieAnim.Text = "Die Anim:"
        '
        'txtAttackSound
        '
        Me.txtAttackSound.Location = New System.Drawing.Point(6, 68)
        Me.txtAttackSound.Name = "txtAttackSound"
        Me.txtAttackSound.Size = New System.Drawing.Size(172, 20)
        Me.txtAttackSound.TabIndex = 85
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 50)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(75, 13)
        Me.Label13.TabIndex = 86
        Me.Label13.Text = "Attack Sound:"
        '
        'numHerb
        '
        Me.numHerb.Location = New System.Drawing.Point(1059, 505)
        Me.numHerb.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numHerb.Name = "numHerb"
        Me.numHerb.Size = New System.Drawing.Size(69, 20)
        Me.numHerb.TabIndex = 69
        '
        'numIce
        '
        Me.numIce.Location = New System.Drawing.Point(1134, 478)
        Me.numIce.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numIce.Name = "numIce"
        Me.numIce.Size = New System.Drawing.Size(69, 20)
        Me.numIce.TabIndex = 68
        '
        'numFire
        '
        Me.numFire.Location = New System.Drawing.Point(1059, 479)
        Me.numFire.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numFire.Name = "numFire"
        Me.numFire.Size = New System.Drawing.Size(69, 20)
        Me.numFire.TabIndex = 67
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(802, 674)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(105, 25)
        Me.btnCancel.TabIndex = 40
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(691, 674)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(105, 25)
        Me.btnDelete.TabIndex = 39
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(580, 674)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(105, 25)
        Me.btnSave.TabIndex = 38
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'tmrGraphics
        '
        Me.tmrGraphics.Enabled = True
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(1056, 423)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(37, 13)
        Me.Label33.TabIndex = 136
        Me.Label33.Text = "Logro:"
        '
        'dudNpcRequiredId
        '
        Me.dudNpcRequiredId.Items.Add("test")
        Me.dudNpcRequiredId.Items.Add("test")
        Me.dudNpcRequiredId.Location = New System.Drawing.Point(6, 19)
        Me.dudNpcRequiredId.Name = "dudNpcRequiredId"
        Me.dudNpcRequiredId.Size = New System.Drawing.Size(170, 20)
        Me.dudNpcRequiredId.TabIndex = 137
        Me.dudNpcRequiredId.Text = "DomainUpDown1"
        '
        'gpbNpcRequired
        '
        Me.gpbNpcRequired.Controls.Add(Me.dudNpcRequiredId)
        Me.gpbNpcRequired.Location = New System.Drawing.Point(1059, 136)
        Me.gpbNpcRequired.Name = "gpbNpcRequired"
        Me.gpbNpcRequired.Size = New System.Drawing.Size(185, 76)
        Me.gpbNpcRequired.TabIndex = 138
        Me.gpbNpcRequired.TabStop = False
        Me.gpbNpcRequired.Text = "Npc Required"
        '
        'chkAvoidDebuff
        '
        Me.chkAvoidDebuff.AutoSize = True
        Me.chkAvoidDebuff.Location = New System.Drawing.Point(1059, 217)
        Me.chkAvoidDebuff.Name = "chkAvoidDebuff"
        Me.chkAvoidDebuff.Size = New System.Drawing.Size(94, 17)
        Me.chkAvoidDebuff.TabIndex = 139
        Me.chkAvoidDebuff.Text = "Avoid Debuff?"
        Me.chkAvoidDebuff.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.dudLocationMap)
        Me.GroupBox5.Location = New System.Drawing.Point(1059, 240)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(185, 76)
        Me.GroupBox5.TabIndex = 140
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Location"
        '
        'dudLocationMap
        '
        Me.dudLocationMap.Items.Add("test")
        Me.dudLocationMap.Items.Add("test")
        Me.dudLocationMap.Location = New System.Drawing.Point(6, 19)
        Me.dudLocationMap.Name = "dudLocationMap"
        Me.dudLocationMap.Size = New System.Drawing.Size(170, 20)
        Me.dudLocationMap.TabIndex = 137
        Me.dudLocationMap.Text = "DomainUpDown1"
        '
        'frmNpc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1372, 711)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.chkAvoidDebuff)
        Me.Controls.Add(Me.gpbNpcRequired)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.cmbAchievements)
        Me.Controls.Add(Me.numFire)
        Me.Controls.Add(Me.numIce)
        Me.Controls.Add(Me.numHerb)
        Me.Controls.Add(Me.chkDojo)
        Me.Controls.Add(Me.chkIgnoreDamage)
        Me.Controls.Add(Me.cmbTileEffect)
        Me.Controls.Add(Me.chkEvent)
        Me.Controls.Add(Me.chkMount)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.chkNotBasicAttack)
        Me.Controls.Add(Me.chkChest)
        Me.Controls.Add(Me.chkMasterSkill)
        Me.Controls.Add(Me.chkBlacksmith)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmNpc"
        Me.Text = "NPC Editor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLocationY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSpell.ResumeLayout(False)
        Me.fraSpell.PerformLayout()
        CType(Me.numLocationX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numYOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numXOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.numScriptFrame, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numScriptInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraInfo.ResumeLayout(False)
        Me.fraInfo.PerformLayout()
        CType(Me.numZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMagicDefense, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDefense, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMagic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpawnSecs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSprite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDamage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHealth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraDrop.ResumeLayout(False)
        Me.fraDrop.PerformLayout()
        CType(Me.numCardDrop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numChance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNPCDrop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCalaveras, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.picDeathAnimation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHerb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numIce, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numFire, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbNpcRequired.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

Partial Class frmItem
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.tvwList = New System.Windows.Forms.TreeView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.numSpecialSalePrice = New System.Windows.Forms.NumericUpDown()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cmbRemoveIf = New System.Windows.Forms.ComboBox()
        Me.txtColor = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmbMaterial = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.chkStackable = New System.Windows.Forms.CheckBox()
        Me.cmbRarity = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.numTexture = New System.Windows.Forms.NumericUpDown()
        Me.lblRevision = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.numSalePrice = New System.Windows.Forms.NumericUpDown()
        Me.picItem = New System.Windows.Forms.PictureBox()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.scrlAnim = New System.Windows.Forms.HScrollBar()
        Me.lblAnim = New System.Windows.Forms.Label()
        Me.scrlPic = New System.Windows.Forms.HScrollBar()
        Me.lblPic = New System.Windows.Forms.Label()
        Me.lblPrice = New System.Windows.Forms.Label()
        Me.cmbBind = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbMentorReq = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.numHonorReq = New System.Windows.Forms.NumericUpDown()
        Me.chkNoCast = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmbStatReq = New System.Windows.Forms.ComboBox()
        Me.cmbSexReq = New System.Windows.Forms.ComboBox()
        Me.numStatReq = New System.Windows.Forms.NumericUpDown()
        Me.numLevelReq = New System.Windows.Forms.NumericUpDown()
        Me.cmbAccessReq = New System.Windows.Forms.ComboBox()
        Me.chkClassReq = New System.Windows.Forms.CheckBox()
        Me.cmbClassReq = New System.Windows.Forms.ComboBox()
        Me.lblLevelReq = New System.Windows.Forms.Label()
        Me.lblAccessReq = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.fraEquipment = New System.Windows.Forms.GroupBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.numBleedingDamage = New System.Windows.Forms.NumericUpDown()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.numExpPenalty = New System.Windows.Forms.NumericUpDown()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.numBronzeSkull = New System.Windows.Forms.NumericUpDown()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.numSkull = New System.Windows.Forms.NumericUpDown()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.numDodge = New System.Windows.Forms.NumericUpDown()
        Me.numAvoidDodge = New System.Windows.Forms.NumericUpDown()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.numFishingLuck = New System.Windows.Forms.NumericUpDown()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkHPConsume = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.cmbTool = New System.Windows.Forms.ComboBox()
        Me.numMPReduction = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.fraElements = New System.Windows.Forms.GroupBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.numElementChance = New System.Windows.Forms.NumericUpDown()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.numElement = New System.Windows.Forms.NumericUpDown()
        Me.cmbElement = New System.Windows.Forms.ComboBox()
        Me.gpbPaperdollGraphics = New System.Windows.Forms.GroupBox()
        Me.txtPaperdollColor = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txtPaperdollOffset = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.scrlPaperdoll = New System.Windows.Forms.HScrollBar()
        Me.cmbAnimatedPaperdoll = New System.Windows.Forms.ComboBox()
        Me.lblPaperDoll = New System.Windows.Forms.Label()
        Me.cmbPaperdollPos = New System.Windows.Forms.ComboBox()
        Me.scrlPaperwidth = New System.Windows.Forms.HScrollBar()
        Me.lblPaperwidth = New System.Windows.Forms.Label()
        Me.chkHair = New System.Windows.Forms.CheckBox()
        Me.picPaperdoll = New System.Windows.Forms.PictureBox()
        Me.chkOverol = New System.Windows.Forms.CheckBox()
        Me.gpbWeapon = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblDamage = New System.Windows.Forms.Label()
        Me.numDamage = New System.Windows.Forms.NumericUpDown()
        Me.cmbMType = New System.Windows.Forms.ComboBox()
        Me.chkProjectil = New System.Windows.Forms.CheckBox()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.scrlSpeed = New System.Windows.Forms.HScrollBar()
        Me.gpbStats = New System.Windows.Forms.GroupBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.numMoleHp = New System.Windows.Forms.NumericUpDown()
        Me.numLootMagnet = New System.Windows.Forms.NumericUpDown()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.numEXPPenaltyReduction = New System.Windows.Forms.NumericUpDown()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.numLuck = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.numMagicDefense = New System.Windows.Forms.NumericUpDown()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.numDefense = New System.Windows.Forms.NumericUpDown()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.numEnhancement = New System.Windows.Forms.NumericUpDown()
        Me.numMpRegen = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.numHPRegen = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lblAddStr = New System.Windows.Forms.Label()
        Me.numCritical = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.scrlAddStr = New System.Windows.Forms.HScrollBar()
        Me.lblAddWill = New System.Windows.Forms.Label()
        Me.numSpeed = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.scrlAddWill = New System.Windows.Forms.HScrollBar()
        Me.lblAddEnd = New System.Windows.Forms.Label()
        Me.numLight = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.scrlAddEnd = New System.Windows.Forms.HScrollBar()
        Me.lblAddInt = New System.Windows.Forms.Label()
        Me.scrlAddInt = New System.Windows.Forms.HScrollBar()
        Me.lblAddSpr = New System.Windows.Forms.Label()
        Me.scrlAddSpr = New System.Windows.Forms.HScrollBar()
        Me.lblAddAgi = New System.Windows.Forms.Label()
        Me.scrlAddAgi = New System.Windows.Forms.HScrollBar()
        Me.numMP = New System.Windows.Forms.NumericUpDown()
        Me.lblHPBonus = New System.Windows.Forms.Label()
        Me.numHP = New System.Windows.Forms.NumericUpDown()
        Me.lblMPBonus = New System.Windows.Forms.Label()
        Me.gpbItemGraphics = New System.Windows.Forms.GroupBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.fraSpell = New System.Windows.Forms.GroupBox()
        Me.scrlSpell = New System.Windows.Forms.HScrollBar()
        Me.lblSpell = New System.Windows.Forms.Label()
        Me.lblSpellName = New System.Windows.Forms.Label()
        Me.fraVitals = New System.Windows.Forms.GroupBox()
        Me.chkVitalPercentage = New System.Windows.Forms.CheckBox()
        Me.cmbVitalMode = New System.Windows.Forms.ComboBox()
        Me.scrlVitalMod = New System.Windows.Forms.HScrollBar()
        Me.lblVitalMod = New System.Windows.Forms.Label()
        Me.tmrPaperdoll = New System.Windows.Forms.Timer(Me.components)
        Me.gpbProjectil = New System.Windows.Forms.GroupBox()
        Me.lblProjectil = New System.Windows.Forms.Label()
        Me.scrlProjectil = New System.Windows.Forms.HScrollBar()
        Me.fraWarp = New System.Windows.Forms.GroupBox()
        Me.scrlWarpMap = New System.Windows.Forms.HScrollBar()
        Me.lblWarpMap = New System.Windows.Forms.Label()
        Me.scrlWarpY = New System.Windows.Forms.HScrollBar()
        Me.lblWarpY = New System.Windows.Forms.Label()
        Me.scrlWarpX = New System.Windows.Forms.HScrollBar()
        Me.lblWarpX = New System.Windows.Forms.Label()
        Me.numSlot = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbRecipe = New System.Windows.Forms.ComboBox()
        Me.cmbAchievements = New System.Windows.Forms.ComboBox()
        Me.cmbBuffs = New System.Windows.Forms.ComboBox()
        Me.cmbNpc = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cmbSpecial = New System.Windows.Forms.ComboBox()
        Me.numBuffDuration = New System.Windows.Forms.NumericUpDown()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.numBuffInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cmbScript = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numSpecialSalePrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInfo.SuspendLayout()
        CType(Me.numTexture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSalePrice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numHonorReq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStatReq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelReq, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraEquipment.SuspendLayout()
        CType(Me.numBleedingDamage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numExpPenalty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBronzeSkull, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSkull, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDodge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAvoidDodge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numFishingLuck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.numMPReduction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraElements.SuspendLayout()
        CType(Me.numElementChance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numElement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbPaperdollGraphics.SuspendLayout()
        CType(Me.picPaperdoll, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbWeapon.SuspendLayout()
        CType(Me.numDamage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbStats.SuspendLayout()
        CType(Me.numMoleHp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLootMagnet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEXPPenaltyReduction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLuck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMagicDefense, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDefense, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEnhancement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMpRegen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHPRegen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCritical, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbItemGraphics.SuspendLayout()
        Me.fraSpell.SuspendLayout()
        Me.fraVitals.SuspendLayout()
        Me.gpbProjectil.SuspendLayout()
        Me.fraWarp.SuspendLayout()
        CType(Me.numSlot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBuffDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBuffInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.txtSearch)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.tvwList)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(346, 780)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Item List"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(267, 11)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(73, 45)
        Me.Button2.TabIndex = 73
        Me.Button2.Text = "Lista"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(8, 35)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(183, 20)
        Me.txtSearch.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(197, 11)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 45)
        Me.Button1.TabIndex = 72
        Me.Button1.Text = "Árbol"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'tvwList
        '
        Me.tvwList.Location = New System.Drawing.Point(8, 61)
        Me.tvwList.Name = "tvwList"
        Me.tvwList.Size = New System.Drawing.Size(332, 713)
        Me.tvwList.TabIndex = 71
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.numSpecialSalePrice)
        Me.GroupBox2.Controls.Add(Me.Label51)
        Me.GroupBox2.Controls.Add(Me.Label44)
        Me.GroupBox2.Controls.Add(Me.cmbRemoveIf)
        Me.GroupBox2.Controls.Add(Me.txtColor)
        Me.GroupBox2.Controls.Add(Me.Label40)
        Me.GroupBox2.Controls.Add(Me.pnlInfo)
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.numTexture)
        Me.GroupBox2.Controls.Add(Me.lblRevision)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.numSalePrice)
        Me.GroupBox2.Controls.Add(Me.picItem)
        Me.GroupBox2.Controls.Add(Me.txtDesc)
        Me.GroupBox2.Controls.Add(Me.scrlAnim)
        Me.GroupBox2.Controls.Add(Me.lblAnim)
        Me.GroupBox2.Controls.Add(Me.scrlPic)
        Me.GroupBox2.Controls.Add(Me.lblPic)
        Me.GroupBox2.Controls.Add(Me.lblPrice)
        Me.GroupBox2.Location = New System.Drawing.Point(363, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(846, 183)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Item"
        Me.GroupBox2.UseCompatibleTextRendering = True
        '
        'numSpecialSalePrice
        '
        Me.numSpecialSalePrice.Location = New System.Drawing.Point(485, 30)
        Me.numSpecialSalePrice.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numSpecialSalePrice.Name = "numSpecialSalePrice"
        Me.numSpecialSalePrice.Size = New System.Drawing.Size(91, 20)
        Me.numSpecialSalePrice.TabIndex = 101
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(482, 14)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(72, 13)
        Me.Label51.TabIndex = 100
        Me.Label51.Text = "Special Price:"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(652, 14)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(59, 13)
        Me.Label44.TabIndex = 99
        Me.Label44.Text = "Remove If:"
        '
        'cmbRemoveIf
        '
        Me.cmbRemoveIf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRemoveIf.FormattingEnabled = True
        Me.cmbRemoveIf.Items.AddRange(New Object() {"None", "Leave Dungeon"})
        Me.cmbRemoveIf.Location = New System.Drawing.Point(655, 29)
        Me.cmbRemoveIf.Name = "cmbRemoveIf"
        Me.cmbRemoveIf.Size = New System.Drawing.Size(185, 21)
        Me.cmbRemoveIf.TabIndex = 98
        '
        'txtColor
        '
        Me.txtColor.Location = New System.Drawing.Point(274, 150)
        Me.txtColor.Name = "txtColor"
        Me.txtColor.Size = New System.Drawing.Size(105, 20)
        Me.txtColor.TabIndex = 93
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(271, 134)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(34, 13)
        Me.Label40.TabIndex = 92
        Me.Label40.Text = "Color:"
        '
        'pnlInfo
        '
        Me.pnlInfo.Controls.Add(Me.Label39)
        Me.pnlInfo.Controls.Add(Me.Label31)
        Me.pnlInfo.Controls.Add(Me.Label1)
        Me.pnlInfo.Controls.Add(Me.txtName)
        Me.pnlInfo.Controls.Add(Me.cmbMaterial)
        Me.pnlInfo.Controls.Add(Me.Label11)
        Me.pnlInfo.Controls.Add(Me.cmbType)
        Me.pnlInfo.Controls.Add(Me.chkStackable)
        Me.pnlInfo.Controls.Add(Me.cmbRarity)
        Me.pnlInfo.Controls.Add(Me.Label10)
        Me.pnlInfo.Location = New System.Drawing.Point(8, 19)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(371, 110)
        Me.pnlInfo.TabIndex = 87
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(3, 5)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(73, 13)
        Me.Label39.TabIndex = 1
        Me.Label39.Text = "Información"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(243, 60)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(47, 13)
        Me.Label31.TabIndex = 86
        Me.Label31.Text = "Material:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nombre:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(6, 37)
        Me.txtName.MaxLength = 50
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(235, 20)
        Me.txtName.TabIndex = 1
        '
        'cmbMaterial
        '
        Me.cmbMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMaterial.FormattingEnabled = True
        Me.cmbMaterial.Items.AddRange(New Object() {"None", "HealHP", "HealMP", "Defense", "Damage", "Magic", "Confused", "Blindness", "Mute", "Burned", "Freezing", "Tired"})
        Me.cmbMaterial.Location = New System.Drawing.Point(246, 76)
        Me.cmbMaterial.Name = "cmbMaterial"
        Me.cmbMaterial.Size = New System.Drawing.Size(115, 21)
        Me.cmbMaterial.TabIndex = 85
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(243, 21)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 13)
        Me.Label11.TabIndex = 72
        Me.Label11.Text = "Tipo:"
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Items.AddRange(New Object() {"None", "Weapon", "Armor", "Helmet", "Legs", "Cape", "Glove", "Ring", "Mask", "Shoulder", "Earrings", "Necklace", "Book", "Belt", "Mount", "Shoes", "Shield", "Consume", "Key", "Script", "Spell", "Recipe", "Arrow", "Warp", "PVP", "Buffs", "Bait", "Master", "Special", "Forge", "Insect", "Combo", "Enhancement", "Giftbox", "Artifact"})
        Me.cmbType.Location = New System.Drawing.Point(246, 36)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(115, 21)
        Me.cmbType.TabIndex = 40
        '
        'chkStackable
        '
        Me.chkStackable.AutoSize = True
        Me.chkStackable.Location = New System.Drawing.Point(287, 5)
        Me.chkStackable.Name = "chkStackable"
        Me.chkStackable.Size = New System.Drawing.Size(74, 17)
        Me.chkStackable.TabIndex = 44
        Me.chkStackable.Text = "Stackable"
        Me.chkStackable.UseVisualStyleBackColor = True
        '
        'cmbRarity
        '
        Me.cmbRarity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRarity.FormattingEnabled = True
        Me.cmbRarity.Items.AddRange(New Object() {"Common", "Event", "Cash", "Colliseum", "Rare", "_"})
        Me.cmbRarity.Location = New System.Drawing.Point(126, 76)
        Me.cmbRarity.Name = "cmbRarity"
        Me.cmbRarity.Size = New System.Drawing.Size(115, 21)
        Me.cmbRarity.TabIndex = 70
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(123, 60)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 13)
        Me.Label10.TabIndex = 71
        Me.Label10.Text = "Rareza:"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(186, 134)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(46, 13)
        Me.Label30.TabIndex = 85
        Me.Label30.Text = "Textura:"
        '
        'numTexture
        '
        Me.numTexture.Location = New System.Drawing.Point(189, 150)
        Me.numTexture.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numTexture.Name = "numTexture"
        Me.numTexture.Size = New System.Drawing.Size(79, 20)
        Me.numTexture.TabIndex = 86
        '
        'lblRevision
        '
        Me.lblRevision.AutoSize = True
        Me.lblRevision.Location = New System.Drawing.Point(780, 14)
        Me.lblRevision.Name = "lblRevision"
        Me.lblRevision.Size = New System.Drawing.Size(60, 13)
        Me.lblRevision.TabIndex = 76
        Me.lblRevision.Text = "Revision: 0"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(385, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(63, 13)
        Me.Label13.TabIndex = 73
        Me.Label13.Text = "Description:"
        '
        'numSalePrice
        '
        Me.numSalePrice.Location = New System.Drawing.Point(388, 30)
        Me.numSalePrice.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numSalePrice.Name = "numSalePrice"
        Me.numSalePrice.Size = New System.Drawing.Size(91, 20)
        Me.numSalePrice.TabIndex = 69
        '
        'picItem
        '
        Me.picItem.BackColor = System.Drawing.Color.Black
        Me.picItem.Location = New System.Drawing.Point(8, 138)
        Me.picItem.Name = "picItem"
        Me.picItem.Size = New System.Drawing.Size(32, 32)
        Me.picItem.TabIndex = 48
        Me.picItem.TabStop = False
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(388, 72)
        Me.txtDesc.MaxLength = 500
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(264, 102)
        Me.txtDesc.TabIndex = 43
        '
        'scrlAnim
        '
        Me.scrlAnim.LargeChange = 1
        Me.scrlAnim.Location = New System.Drawing.Point(655, 79)
        Me.scrlAnim.Name = "scrlAnim"
        Me.scrlAnim.Size = New System.Drawing.Size(165, 21)
        Me.scrlAnim.TabIndex = 39
        '
        'lblAnim
        '
        Me.lblAnim.AutoSize = True
        Me.lblAnim.Location = New System.Drawing.Point(652, 63)
        Me.lblAnim.Name = "lblAnim"
        Me.lblAnim.Size = New System.Drawing.Size(62, 13)
        Me.lblAnim.TabIndex = 9
        Me.lblAnim.Text = "Anim: None"
        '
        'scrlPic
        '
        Me.scrlPic.LargeChange = 1
        Me.scrlPic.Location = New System.Drawing.Point(49, 153)
        Me.scrlPic.Maximum = 0
        Me.scrlPic.Name = "scrlPic"
        Me.scrlPic.Size = New System.Drawing.Size(132, 17)
        Me.scrlPic.TabIndex = 5
        '
        'lblPic
        '
        Me.lblPic.AutoSize = True
        Me.lblPic.Location = New System.Drawing.Point(46, 138)
        Me.lblPic.Name = "lblPic"
        Me.lblPic.Size = New System.Drawing.Size(34, 13)
        Me.lblPic.TabIndex = 4
        Me.lblPic.Text = "Pic: 0"
        '
        'lblPrice
        '
        Me.lblPrice.AutoSize = True
        Me.lblPrice.Location = New System.Drawing.Point(385, 14)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(34, 13)
        Me.lblPrice.TabIndex = 2
        Me.lblPrice.Text = "Price:"
        '
        'cmbBind
        '
        Me.cmbBind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBind.FormattingEnabled = True
        Me.cmbBind.Items.AddRange(New Object() {"None", "Bind on Character", "Bind on Equipment", "Bind on Account"})
        Me.cmbBind.Location = New System.Drawing.Point(279, 37)
        Me.cmbBind.Name = "cmbBind"
        Me.cmbBind.Size = New System.Drawing.Size(92, 21)
        Me.cmbBind.TabIndex = 37
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(276, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Bind Type:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbMentorReq)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.numHonorReq)
        Me.GroupBox3.Controls.Add(Me.chkNoCast)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.cmbStatReq)
        Me.GroupBox3.Controls.Add(Me.cmbSexReq)
        Me.GroupBox3.Controls.Add(Me.numStatReq)
        Me.GroupBox3.Controls.Add(Me.numLevelReq)
        Me.GroupBox3.Controls.Add(Me.cmbAccessReq)
        Me.GroupBox3.Controls.Add(Me.chkClassReq)
        Me.GroupBox3.Controls.Add(Me.cmbClassReq)
        Me.GroupBox3.Controls.Add(Me.cmbBind)
        Me.GroupBox3.Controls.Add(Me.lblLevelReq)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.lblAccessReq)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(364, 191)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(845, 92)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Requerimientos"
        '
        'cmbMentorReq
        '
        Me.cmbMentorReq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMentorReq.FormattingEnabled = True
        Me.cmbMentorReq.Items.AddRange(New Object() {"No Req", "Mentor"})
        Me.cmbMentorReq.Location = New System.Drawing.Point(145, 62)
        Me.cmbMentorReq.Name = "cmbMentorReq"
        Me.cmbMentorReq.Size = New System.Drawing.Size(127, 21)
        Me.cmbMentorReq.TabIndex = 80
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(369, 64)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(39, 13)
        Me.Label24.TabIndex = 78
        Me.Label24.Text = "Honor:"
        '
        'numHonorReq
        '
        Me.numHonorReq.Location = New System.Drawing.Point(418, 62)
        Me.numHonorReq.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numHonorReq.Name = "numHonorReq"
        Me.numHonorReq.Size = New System.Drawing.Size(127, 20)
        Me.numHonorReq.TabIndex = 79
        '
        'chkNoCast
        '
        Me.chkNoCast.AutoSize = True
        Me.chkNoCast.Location = New System.Drawing.Point(463, 14)
        Me.chkNoCast.Name = "chkNoCast"
        Me.chkNoCast.Size = New System.Drawing.Size(70, 17)
        Me.chkNoCast.TabIndex = 77
        Me.chkNoCast.Text = "No Cast?"
        Me.chkNoCast.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(369, 21)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(51, 13)
        Me.Label15.TabIndex = 74
        Me.Label15.Text = "Sex Req:"
        '
        'cmbStatReq
        '
        Me.cmbStatReq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatReq.FormattingEnabled = True
        Me.cmbStatReq.Items.AddRange(New Object() {"STR", "END", "SPR", "WILL", "INT", "AGI"})
        Me.cmbStatReq.Location = New System.Drawing.Point(551, 37)
        Me.cmbStatReq.Name = "cmbStatReq"
        Me.cmbStatReq.Size = New System.Drawing.Size(65, 21)
        Me.cmbStatReq.TabIndex = 76
        '
        'cmbSexReq
        '
        Me.cmbSexReq.AutoCompleteCustomSource.AddRange(New String() {"None", "Male", "Female"})
        Me.cmbSexReq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSexReq.FormattingEnabled = True
        Me.cmbSexReq.Items.AddRange(New Object() {"None", "Male", "Female"})
        Me.cmbSexReq.Location = New System.Drawing.Point(372, 37)
        Me.cmbSexReq.Name = "cmbSexReq"
        Me.cmbSexReq.Size = New System.Drawing.Size(173, 21)
        Me.cmbSexReq.TabIndex = 73
        '
        'numStatReq
        '
        Me.numStatReq.Location = New System.Drawing.Point(551, 64)
        Me.numStatReq.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numStatReq.Name = "numStatReq"
        Me.numStatReq.Size = New System.Drawing.Size(65, 20)
        Me.numStatReq.TabIndex = 75
        '
        'numLevelReq
        '
        Me.numLevelReq.Location = New System.Drawing.Point(66, 62)
        Me.numLevelReq.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numLevelReq.Name = "numLevelReq"
        Me.numLevelReq.Size = New System.Drawing.Size(73, 20)
        Me.numLevelReq.TabIndex = 74
        '
        'cmbAccessReq
        '
        Me.cmbAccessReq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAccessReq.FormattingEnabled = True
        Me.cmbAccessReq.Items.AddRange(New Object() {"All Access", "Moderator", "Access Level 2", "Access Level 3", "Administrator"})
        Me.cmbAccessReq.Location = New System.Drawing.Point(145, 37)
        Me.cmbAccessReq.Name = "cmbAccessReq"
        Me.cmbAccessReq.Size = New System.Drawing.Size(127, 21)
        Me.cmbAccessReq.TabIndex = 57
        '
        'chkClassReq
        '
        Me.chkClassReq.AutoSize = True
        Me.chkClassReq.Location = New System.Drawing.Point(66, 17)
        Me.chkClassReq.Name = "chkClassReq"
        Me.chkClassReq.Size = New System.Drawing.Size(88, 17)
        Me.chkClassReq.TabIndex = 46
        Me.chkClassReq.Text = "Not allowed?"
        Me.chkClassReq.UseVisualStyleBackColor = True
        '
        'cmbClassReq
        '
        Me.cmbClassReq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClassReq.FormattingEnabled = True
        Me.cmbClassReq.Location = New System.Drawing.Point(12, 37)
        Me.cmbClassReq.Name = "cmbClassReq"
        Me.cmbClassReq.Size = New System.Drawing.Size(127, 21)
        Me.cmbClassReq.TabIndex = 41
        '
        'lblLevelReq
        '
        Me.lblLevelReq.AutoSize = True
        Me.lblLevelReq.Location = New System.Drawing.Point(8, 64)
        Me.lblLevelReq.Name = "lblLevelReq"
        Me.lblLevelReq.Size = New System.Drawing.Size(59, 13)
        Me.lblLevelReq.TabIndex = 2
        Me.lblLevelReq.Text = "Level Req:"
        '
        'lblAccessReq
        '
        Me.lblAccessReq.AutoSize = True
        Me.lblAccessReq.Location = New System.Drawing.Point(158, 20)
        Me.lblAccessReq.Name = "lblAccessReq"
        Me.lblAccessReq.Size = New System.Drawing.Size(68, 13)
        Me.lblAccessReq.TabIndex = 1
        Me.lblAccessReq.Text = "Access Req:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Class Req:"
        '
        'fraEquipment
        '
        Me.fraEquipment.Controls.Add(Me.Label52)
        Me.fraEquipment.Controls.Add(Me.numBleedingDamage)
        Me.fraEquipment.Controls.Add(Me.Label49)
        Me.fraEquipment.Controls.Add(Me.numExpPenalty)
        Me.fraEquipment.Controls.Add(Me.Label48)
        Me.fraEquipment.Controls.Add(Me.numBronzeSkull)
        Me.fraEquipment.Controls.Add(Me.Label47)
        Me.fraEquipment.Controls.Add(Me.numSkull)
        Me.fraEquipment.Controls.Add(Me.Label46)
        Me.fraEquipment.Controls.Add(Me.numDodge)
        Me.fraEquipment.Controls.Add(Me.numAvoidDodge)
        Me.fraEquipment.Controls.Add(Me.Label42)
        Me.fraEquipment.Controls.Add(Me.numFishingLuck)
        Me.fraEquipment.Controls.Add(Me.Label41)
        Me.fraEquipment.Controls.Add(Me.Panel1)
        Me.fraEquipment.Controls.Add(Me.fraElements)
        Me.fraEquipment.Controls.Add(Me.gpbPaperdollGraphics)
        Me.fraEquipment.Controls.Add(Me.gpbWeapon)
        Me.fraEquipment.Controls.Add(Me.gpbStats)
        Me.fraEquipment.Location = New System.Drawing.Point(364, 288)
        Me.fraEquipment.Name = "fraEquipment"
        Me.fraEquipment.Size = New System.Drawing.Size(668, 497)
        Me.fraEquipment.TabIndex = 4
        Me.fraEquipment.TabStop = False
        Me.fraEquipment.Text = "Equipamiento"
        Me.fraEquipment.Visible = False
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(281, 417)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(75, 13)
        Me.Label52.TabIndex = 106
        Me.Label52.Text = "Bleed 10=>1%"
        '
        'numBleedingDamage
        '
        Me.numBleedingDamage.Location = New System.Drawing.Point(284, 433)
        Me.numBleedingDamage.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numBleedingDamage.Name = "numBleedingDamage"
        Me.numBleedingDamage.Size = New System.Drawing.Size(80, 20)
        Me.numBleedingDamage.TabIndex = 107
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(533, 374)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(101, 13)
        Me.Label49.TabIndex = 104
        Me.Label49.Text = "EXP Penalty 10=1%"
        '
        'numExpPenalty
        '
        Me.numExpPenalty.Location = New System.Drawing.Point(536, 390)
        Me.numExpPenalty.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numExpPenalty.Name = "numExpPenalty"
        Me.numExpPenalty.Size = New System.Drawing.Size(80, 20)
        Me.numExpPenalty.TabIndex = 105
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(450, 374)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(101, 13)
        Me.Label48.TabIndex = 102
        Me.Label48.Text = "Bronze Skull 10>1%"
        '
        'numBronzeSkull
        '
        Me.numBronzeSkull.Location = New System.Drawing.Point(453, 390)
        Me.numBronzeSkull.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numBronzeSkull.Name = "numBronzeSkull"
        Me.numBronzeSkull.Size = New System.Drawing.Size(80, 20)
        Me.numBronzeSkull.TabIndex = 103
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(367, 374)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(65, 13)
        Me.Label47.TabIndex = 100
        Me.Label47.Text = "Skull 10>1%"
        '
        'numSkull
        '
        Me.numSkull.Location = New System.Drawing.Point(370, 390)
        Me.numSkull.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numSkull.Name = "numSkull"
        Me.numSkull.Size = New System.Drawing.Size(80, 20)
        Me.numSkull.TabIndex = 101
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(281, 374)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(80, 13)
        Me.Label46.TabIndex = 98
        Me.Label46.Text = "Dodge 10=>1%"
        '
        'numDodge
        '
        Me.numDodge.Location = New System.Drawing.Point(284, 390)
        Me.numDodge.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numDodge.Name = "numDodge"
        Me.numDodge.Size = New System.Drawing.Size(80, 20)
        Me.numDodge.TabIndex = 99
        '
        'numAvoidDodge
        '
        Me.numAvoidDodge.Location = New System.Drawing.Point(475, 32)
        Me.numAvoidDodge.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numAvoidDodge.Name = "numAvoidDodge"
        Me.numAvoidDodge.Size = New System.Drawing.Size(80, 20)
        Me.numAvoidDodge.TabIndex = 97
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(473, 16)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(72, 13)
        Me.Label42.TabIndex = 96
        Me.Label42.Text = "Avoid Dodge:"
        '
        'numFishingLuck
        '
        Me.numFishingLuck.Location = New System.Drawing.Point(389, 33)
        Me.numFishingLuck.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numFishingLuck.Name = "numFishingLuck"
        Me.numFishingLuck.Size = New System.Drawing.Size(80, 20)
        Me.numFishingLuck.TabIndex = 95
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(387, 17)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(70, 13)
        Me.Label41.TabIndex = 94
        Me.Label41.Text = "Fishing Luck:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkHPConsume)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.Label36)
        Me.Panel1.Controls.Add(Me.cmbTool)
        Me.Panel1.Controls.Add(Me.numMPReduction)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Location = New System.Drawing.Point(6, 372)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(272, 117)
        Me.Panel1.TabIndex = 88
        '
        'chkHPConsume
        '
        Me.chkHPConsume.AutoSize = True
        Me.chkHPConsume.Location = New System.Drawing.Point(139, 21)
        Me.chkHPConsume.Name = "chkHPConsume"
        Me.chkHPConsume.Size = New System.Drawing.Size(103, 17)
        Me.chkHPConsume.TabIndex = 89
        Me.chkHPConsume.Text = "Consumo de HP"
        Me.chkHPConsume.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(3, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(75, 13)
        Me.Label14.TabIndex = 88
        Me.Label14.Text = "Herramienta"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(3, 68)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(93, 13)
        Me.Label36.TabIndex = 87
        Me.Label36.Text = "Reducción de MP"
        '
        'cmbTool
        '
        Me.cmbTool.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTool.FormattingEnabled = True
        Me.cmbTool.Items.AddRange(New Object() {"None", "Sword", "Bow", "Staff", "Rod(Fishing)", "Hatchet(Woodcutting)", "Pickaxe(Mining)", "Dagger", "Net"})
        Me.cmbTool.Location = New System.Drawing.Point(6, 41)
        Me.cmbTool.Name = "cmbTool"
        Me.cmbTool.Size = New System.Drawing.Size(127, 21)
        Me.cmbTool.TabIndex = 41
        '
        'numMPReduction
        '
        Me.numMPReduction.Location = New System.Drawing.Point(6, 84)
        Me.numMPReduction.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numMPReduction.Name = "numMPReduction"
        Me.numMPReduction.Size = New System.Drawing.Size(127, 20)
        Me.numMPReduction.TabIndex = 86
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Tipo:"
        '
        'fraElements
        '
        Me.fraElements.Controls.Add(Me.Label33)
        Me.fraElements.Controls.Add(Me.numElementChance)
        Me.fraElements.Controls.Add(Me.Label32)
        Me.fraElements.Controls.Add(Me.numElement)
        Me.fraElements.Controls.Add(Me.cmbElement)
        Me.fraElements.Location = New System.Drawing.Point(387, 294)
        Me.fraElements.Name = "fraElements"
        Me.fraElements.Size = New System.Drawing.Size(272, 72)
        Me.fraElements.TabIndex = 83
        Me.fraElements.TabStop = False
        Me.fraElements.Text = "Elementos"
        Me.fraElements.Visible = False
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(139, 49)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(47, 13)
        Me.Label33.TabIndex = 89
        Me.Label33.Text = "Chance:"
        '
        'numElementChance
        '
        Me.numElementChance.Location = New System.Drawing.Point(186, 45)
        Me.numElementChance.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numElementChance.Name = "numElementChance"
        Me.numElementChance.Size = New System.Drawing.Size(80, 20)
        Me.numElementChance.TabIndex = 88
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(3, 47)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(50, 13)
        Me.Label32.TabIndex = 87
        Me.Label32.Text = "Damage:"
        '
        'numElement
        '
        Me.numElement.Location = New System.Drawing.Point(56, 45)
        Me.numElement.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numElement.Name = "numElement"
        Me.numElement.Size = New System.Drawing.Size(80, 20)
        Me.numElement.TabIndex = 86
        '
        'cmbElement
        '
        Me.cmbElement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbElement.FormattingEnabled = True
        Me.cmbElement.Items.AddRange(New Object() {"HP", "MP", "EXP"})
        Me.cmbElement.Location = New System.Drawing.Point(6, 18)
        Me.cmbElement.Name = "cmbElement"
        Me.cmbElement.Size = New System.Drawing.Size(260, 21)
        Me.cmbElement.TabIndex = 38
        '
        'gpbPaperdollGraphics
        '
        Me.gpbPaperdollGraphics.Controls.Add(Me.txtPaperdollColor)
        Me.gpbPaperdollGraphics.Controls.Add(Me.Label45)
        Me.gpbPaperdollGraphics.Controls.Add(Me.Label43)
        Me.gpbPaperdollGraphics.Controls.Add(Me.txtPaperdollOffset)
        Me.gpbPaperdollGraphics.Controls.Add(Me.Label7)
        Me.gpbPaperdollGraphics.Controls.Add(Me.scrlPaperdoll)
        Me.gpbPaperdollGraphics.Controls.Add(Me.cmbAnimatedPaperdoll)
        Me.gpbPaperdollGraphics.Controls.Add(Me.lblPaperDoll)
        Me.gpbPaperdollGraphics.Controls.Add(Me.cmbPaperdollPos)
        Me.gpbPaperdollGraphics.Controls.Add(Me.scrlPaperwidth)
        Me.gpbPaperdollGraphics.Controls.Add(Me.lblPaperwidth)
        Me.gpbPaperdollGraphics.Controls.Add(Me.chkHair)
        Me.gpbPaperdollGraphics.Controls.Add(Me.picPaperdoll)
        Me.gpbPaperdollGraphics.Controls.Add(Me.chkOverol)
        Me.gpbPaperdollGraphics.Location = New System.Drawing.Point(387, 86)
        Me.gpbPaperdollGraphics.Name = "gpbPaperdollGraphics"
        Me.gpbPaperdollGraphics.Size = New System.Drawing.Size(272, 202)
        Me.gpbPaperdollGraphics.TabIndex = 81
        Me.gpbPaperdollGraphics.TabStop = False
        Me.gpbPaperdollGraphics.Text = "Gráficos"
        '
        'txtPaperdollColor
        '
        Me.txtPaperdollColor.Location = New System.Drawing.Point(9, 172)
        Me.txtPaperdollColor.Name = "txtPaperdollColor"
        Me.txtPaperdollColor.Size = New System.Drawing.Size(105, 20)
        Me.txtPaperdollColor.TabIndex = 95
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(6, 156)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(34, 13)
        Me.Label45.TabIndex = 94
        Me.Label45.Text = "Color:"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(6, 119)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(38, 13)
        Me.Label43.TabIndex = 88
        Me.Label43.Text = "Offset:"
        '
        'txtPaperdollOffset
        '
        Me.txtPaperdollOffset.Location = New System.Drawing.Point(9, 134)
        Me.txtPaperdollOffset.Name = "txtPaperdollOffset"
        Me.txtPaperdollOffset.Size = New System.Drawing.Size(127, 20)
        Me.txtPaperdollOffset.TabIndex = 87
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(136, 77)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 13)
        Me.Label7.TabIndex = 86
        Me.Label7.Text = "Animated Paperdoll: "
        '
        'scrlPaperdoll
        '
        Me.scrlPaperdoll.LargeChange = 1
        Me.scrlPaperdoll.Location = New System.Drawing.Point(9, 29)
        Me.scrlPaperdoll.Name = "scrlPaperdoll"
        Me.scrlPaperdoll.Size = New System.Drawing.Size(124, 18)
        Me.scrlPaperdoll.TabIndex = 58
        '
        'cmbAnimatedPaperdoll
        '
        Me.cmbAnimatedPaperdoll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnimatedPaperdoll.FormattingEnabled = True
        Me.cmbAnimatedPaperdoll.Items.AddRange(New Object() {"None", "Breath", "No-Breath"})
        Me.cmbAnimatedPaperdoll.Location = New System.Drawing.Point(139, 93)
        Me.cmbAnimatedPaperdoll.Name = "cmbAnimatedPaperdoll"
        Me.cmbAnimatedPaperdoll.Size = New System.Drawing.Size(127, 21)
        Me.cmbAnimatedPaperdoll.TabIndex = 85
        '
        'lblPaperDoll
        '
        Me.lblPaperDoll.AutoSize = True
        Me.lblPaperDoll.Location = New System.Drawing.Point(6, 16)
        Me.lblPaperDoll.Name = "lblPaperDoll"
        Me.lblPaperDoll.Size = New System.Drawing.Size(63, 13)
        Me.lblPaperDoll.TabIndex = 57
        Me.lblPaperDoll.Text = "Paperdoll: 0"
        '
        'cmbPaperdollPos
        '
        Me.cmbPaperdollPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaperdollPos.FormattingEnabled = True
        Me.cmbPaperdollPos.Items.AddRange(New Object() {"DIR_DOWN", "DIR_UP", "DIR_LEFT", "DIR_RIGHT"})
        Me.cmbPaperdollPos.Location = New System.Drawing.Point(79, 52)
        Me.cmbPaperdollPos.Name = "cmbPaperdollPos"
        Me.cmbPaperdollPos.Size = New System.Drawing.Size(187, 21)
        Me.cmbPaperdollPos.TabIndex = 71
        '
        'scrlPaperwidth
        '
        Me.scrlPaperwidth.LargeChange = 1
        Me.scrlPaperwidth.Location = New System.Drawing.Point(139, 29)
        Me.scrlPaperwidth.Name = "scrlPaperwidth"
        Me.scrlPaperwidth.Size = New System.Drawing.Size(127, 18)
        Me.scrlPaperwidth.TabIndex = 45
        '
        'lblPaperwidth
        '
        Me.lblPaperwidth.AutoSize = True
        Me.lblPaperwidth.Location = New System.Drawing.Point(136, 16)
        Me.lblPaperwidth.Name = "lblPaperwidth"
        Me.lblPaperwidth.Size = New System.Drawing.Size(47, 13)
        Me.lblPaperwidth.TabIndex = 46
        Me.lblPaperwidth.Text = "Width: 0"
        '
        'chkHair
        '
        Me.chkHair.AutoSize = True
        Me.chkHair.Location = New System.Drawing.Point(79, 99)
        Me.chkHair.Name = "chkHair"
        Me.chkHair.Size = New System.Drawing.Size(45, 17)
        Me.chkHair.TabIndex = 45
        Me.chkHair.Text = "Hair"
        Me.chkHair.UseVisualStyleBackColor = True
        '
        'picPaperdoll
        '
        Me.picPaperdoll.BackColor = System.Drawing.Color.Black
        Me.picPaperdoll.Location = New System.Drawing.Point(9, 52)
        Me.picPaperdoll.Name = "picPaperdoll"
        Me.picPaperdoll.Size = New System.Drawing.Size(64, 64)
        Me.picPaperdoll.TabIndex = 56
        Me.picPaperdoll.TabStop = False
        '
        'chkOverol
        '
        Me.chkOverol.AutoSize = True
        Me.chkOverol.Location = New System.Drawing.Point(79, 79)
        Me.chkOverol.Name = "chkOverol"
        Me.chkOverol.Size = New System.Drawing.Size(57, 17)
        Me.chkOverol.TabIndex = 59
        Me.chkOverol.Text = "Overol"
        Me.chkOverol.UseVisualStyleBackColor = True
        '
        'gpbWeapon
        '
        Me.gpbWeapon.Controls.Add(Me.Label21)
        Me.gpbWeapon.Controls.Add(Me.lblDamage)
        Me.gpbWeapon.Controls.Add(Me.numDamage)
        Me.gpbWeapon.Controls.Add(Me.cmbMType)
        Me.gpbWeapon.Controls.Add(Me.chkProjectil)
        Me.gpbWeapon.Controls.Add(Me.lblSpeed)
        Me.gpbWeapon.Controls.Add(Me.scrlSpeed)
        Me.gpbWeapon.Location = New System.Drawing.Point(6, 243)
        Me.gpbWeapon.Name = "gpbWeapon"
        Me.gpbWeapon.Size = New System.Drawing.Size(375, 123)
        Me.gpbWeapon.TabIndex = 81
        Me.gpbWeapon.TabStop = False
        Me.gpbWeapon.Text = "Arma"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(3, 18)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(31, 13)
        Me.Label21.TabIndex = 69
        Me.Label21.Text = "Tipo:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDamage
        '
        Me.lblDamage.AutoSize = True
        Me.lblDamage.Location = New System.Drawing.Point(3, 56)
        Me.lblDamage.Name = "lblDamage"
        Me.lblDamage.Size = New System.Drawing.Size(50, 13)
        Me.lblDamage.TabIndex = 1
        Me.lblDamage.Text = "Damage:"
        '
        'numDamage
        '
        Me.numDamage.Location = New System.Drawing.Point(6, 72)
        Me.numDamage.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numDamage.Name = "numDamage"
        Me.numDamage.Size = New System.Drawing.Size(127, 20)
        Me.numDamage.TabIndex = 68
        '
        'cmbMType
        '
        Me.cmbMType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMType.FormattingEnabled = True
        Me.cmbMType.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbMType.Location = New System.Drawing.Point(6, 34)
        Me.cmbMType.Name = "cmbMType"
        Me.cmbMType.Size = New System.Drawing.Size(127, 21)
        Me.cmbMType.TabIndex = 60
        '
        'chkProjectil
        '
        Me.chkProjectil.AutoSize = True
        Me.chkProjectil.Location = New System.Drawing.Point(6, 98)
        Me.chkProjectil.Name = "chkProjectil"
        Me.chkProjectil.Size = New System.Drawing.Size(63, 17)
        Me.chkProjectil.TabIndex = 45
        Me.chkProjectil.Text = "Projectil"
        Me.chkProjectil.UseVisualStyleBackColor = True
        '
        'lblSpeed
        '
        Me.lblSpeed.AutoSize = True
        Me.lblSpeed.Location = New System.Drawing.Point(136, 58)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(79, 13)
        Me.lblSpeed.TabIndex = 2
        Me.lblSpeed.Text = "Speed: 0.1 sec"
        '
        'scrlSpeed
        '
        Me.scrlSpeed.LargeChange = 100
        Me.scrlSpeed.Location = New System.Drawing.Point(139, 72)
        Me.scrlSpeed.Maximum = 3000
        Me.scrlSpeed.Minimum = 100
        Me.scrlSpeed.Name = "scrlSpeed"
        Me.scrlSpeed.Size = New System.Drawing.Size(127, 20)
        Me.scrlSpeed.TabIndex = 43
        Me.scrlSpeed.Value = 100
        '
        'gpbStats
        '
        Me.gpbStats.Controls.Add(Me.Label38)
        Me.gpbStats.Controls.Add(Me.numMoleHp)
        Me.gpbStats.Controls.Add(Me.numLootMagnet)
        Me.gpbStats.Controls.Add(Me.Label37)
        Me.gpbStats.Controls.Add(Me.numEXPPenaltyReduction)
        Me.gpbStats.Controls.Add(Me.Label34)
        Me.gpbStats.Controls.Add(Me.numLuck)
        Me.gpbStats.Controls.Add(Me.Label8)
        Me.gpbStats.Controls.Add(Me.Label29)
        Me.gpbStats.Controls.Add(Me.numMagicDefense)
        Me.gpbStats.Controls.Add(Me.Label28)
        Me.gpbStats.Controls.Add(Me.numDefense)
        Me.gpbStats.Controls.Add(Me.Label27)
        Me.gpbStats.Controls.Add(Me.numEnhancement)
        Me.gpbStats.Controls.Add(Me.numMpRegen)
        Me.gpbStats.Controls.Add(Me.Label25)
        Me.gpbStats.Controls.Add(Me.numHPRegen)
        Me.gpbStats.Controls.Add(Me.Label26)
        Me.gpbStats.Controls.Add(Me.lblAddStr)
        Me.gpbStats.Controls.Add(Me.numCritical)
        Me.gpbStats.Controls.Add(Me.Label9)
        Me.gpbStats.Controls.Add(Me.scrlAddStr)
        Me.gpbStats.Controls.Add(Me.lblAddWill)
        Me.gpbStats.Controls.Add(Me.numSpeed)
        Me.gpbStats.Controls.Add(Me.Label6)
        Me.gpbStats.Controls.Add(Me.scrlAddWill)
        Me.gpbStats.Controls.Add(Me.lblAddEnd)
        Me.gpbStats.Controls.Add(Me.numLight)
        Me.gpbStats.Controls.Add(Me.Label5)
        Me.gpbStats.Controls.Add(Me.scrlAddEnd)
        Me.gpbStats.Controls.Add(Me.lblAddInt)
        Me.gpbStats.Controls.Add(Me.scrlAddInt)
        Me.gpbStats.Controls.Add(Me.lblAddSpr)
        Me.gpbStats.Controls.Add(Me.scrlAddSpr)
        Me.gpbStats.Controls.Add(Me.lblAddAgi)
        Me.gpbStats.Controls.Add(Me.scrlAddAgi)
        Me.gpbStats.Controls.Add(Me.numMP)
        Me.gpbStats.Controls.Add(Me.lblHPBonus)
        Me.gpbStats.Controls.Add(Me.numHP)
        Me.gpbStats.Controls.Add(Me.lblMPBonus)
        Me.gpbStats.Location = New System.Drawing.Point(6, 17)
        Me.gpbStats.Name = "gpbStats"
        Me.gpbStats.Size = New System.Drawing.Size(375, 226)
        Me.gpbStats.TabIndex = 82
        Me.gpbStats.TabStop = False
        Me.gpbStats.Text = "Atributos"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(266, 11)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(99, 13)
        Me.Label38.TabIndex = 91
        Me.Label38.Text = "Atracción de Botín:"
        '
        'numMoleHp
        '
        Me.numMoleHp.Location = New System.Drawing.Point(268, 63)
        Me.numMoleHp.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numMoleHp.Name = "numMoleHp"
        Me.numMoleHp.Size = New System.Drawing.Size(80, 20)
        Me.numMoleHp.TabIndex = 97
        '
        'numLootMagnet
        '
        Me.numLootMagnet.Location = New System.Drawing.Point(268, 26)
        Me.numLootMagnet.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numLootMagnet.Name = "numLootMagnet"
        Me.numLootMagnet.Size = New System.Drawing.Size(80, 20)
        Me.numLootMagnet.TabIndex = 90
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(266, 47)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(70, 13)
        Me.Label37.TabIndex = 96
        Me.Label37.Text = "HP del Topo:"
        '
        'numEXPPenaltyReduction
        '
        Me.numEXPPenaltyReduction.Location = New System.Drawing.Point(9, 189)
        Me.numEXPPenaltyReduction.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numEXPPenaltyReduction.Name = "numEXPPenaltyReduction"
        Me.numEXPPenaltyReduction.Size = New System.Drawing.Size(79, 20)
        Me.numEXPPenaltyReduction.TabIndex = 95
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(6, 174)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(69, 13)
        Me.Label34.TabIndex = 94
        Me.Label34.Text = "EXP Penalty:"
        '
        'numLuck
        '
        Me.numLuck.Location = New System.Drawing.Point(94, 190)
        Me.numLuck.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numLuck.Name = "numLuck"
        Me.numLuck.Size = New System.Drawing.Size(80, 20)
        Me.numLuck.TabIndex = 93
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(92, 174)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(34, 13)
        Me.Label8.TabIndex = 92
        Me.Label8.Text = "Luck:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(266, 174)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(59, 13)
        Me.Label29.TabIndex = 90
        Me.Label29.Text = "Magic Def:"
        '
        'numMagicDefense
        '
        Me.numMagicDefense.Location = New System.Drawing.Point(269, 190)
        Me.numMagicDefense.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numMagicDefense.Name = "numMagicDefense"
        Me.numMagicDefense.Size = New System.Drawing.Size(80, 20)
        Me.numMagicDefense.TabIndex = 91
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(266, 132)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(50, 13)
        Me.Label28.TabIndex = 88
        Me.Label28.Text = "Defense:"
        '
        'numDefense
        '
        Me.numDefense.Location = New System.Drawing.Point(269, 148)
        Me.numDefense.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numDefense.Name = "numDefense"
        Me.numDefense.Size = New System.Drawing.Size(79, 20)
        Me.numDefense.TabIndex = 89
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(181, 132)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(76, 13)
        Me.Label27.TabIndex = 86
        Me.Label27.Text = "Enhancement:"
        '
        'numEnhancement
        '
        Me.numEnhancement.Location = New System.Drawing.Point(184, 148)
        Me.numEnhancement.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numEnhancement.Name = "numEnhancement"
        Me.numEnhancement.Size = New System.Drawing.Size(79, 20)
        Me.numEnhancement.TabIndex = 87
        '
        'numMpRegen
        '
        Me.numMpRegen.Location = New System.Drawing.Point(269, 105)
        Me.numMpRegen.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numMpRegen.Name = "numMpRegen"
        Me.numMpRegen.Size = New System.Drawing.Size(80, 20)
        Me.numMpRegen.TabIndex = 85
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(181, 89)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(60, 13)
        Me.Label25.TabIndex = 82
        Me.Label25.Text = "HP Regen:"
        '
        'numHPRegen
        '
        Me.numHPRegen.Location = New System.Drawing.Point(184, 105)
        Me.numHPRegen.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numHPRegen.Name = "numHPRegen"
        Me.numHPRegen.Size = New System.Drawing.Size(79, 20)
        Me.numHPRegen.TabIndex = 84
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(267, 89)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(64, 13)
        Me.Label26.TabIndex = 83
        Me.Label26.Text = "MP Regen: "
        '
        'lblAddStr
        '
        Me.lblAddStr.AutoSize = True
        Me.lblAddStr.Location = New System.Drawing.Point(6, 18)
        Me.lblAddStr.Name = "lblAddStr"
        Me.lblAddStr.Size = New System.Drawing.Size(38, 13)
        Me.lblAddStr.TabIndex = 44
        Me.lblAddStr.Text = "+Str: 0"
        '
        'numCritical
        '
        Me.numCritical.Location = New System.Drawing.Point(9, 148)
        Me.numCritical.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numCritical.Name = "numCritical"
        Me.numCritical.Size = New System.Drawing.Size(79, 20)
        Me.numCritical.TabIndex = 81
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 132)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 13)
        Me.Label9.TabIndex = 80
        Me.Label9.Text = "Critical:"
        '
        'scrlAddStr
        '
        Me.scrlAddStr.LargeChange = 1
        Me.scrlAddStr.Location = New System.Drawing.Point(7, 34)
        Me.scrlAddStr.Name = "scrlAddStr"
        Me.scrlAddStr.Size = New System.Drawing.Size(81, 14)
        Me.scrlAddStr.TabIndex = 45
        '
        'lblAddWill
        '
        Me.lblAddWill.AutoSize = True
        Me.lblAddWill.Location = New System.Drawing.Point(6, 56)
        Me.lblAddWill.Name = "lblAddWill"
        Me.lblAddWill.Size = New System.Drawing.Size(42, 13)
        Me.lblAddWill.TabIndex = 46
        Me.lblAddWill.Text = "+Will: 0"
        '
        'numSpeed
        '
        Me.numSpeed.Location = New System.Drawing.Point(184, 190)
        Me.numSpeed.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numSpeed.Name = "numSpeed"
        Me.numSpeed.Size = New System.Drawing.Size(79, 20)
        Me.numSpeed.TabIndex = 75
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(185, 174)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 74
        Me.Label6.Text = "Speed:"
        '
        'scrlAddWill
        '
        Me.scrlAddWill.LargeChange = 1
        Me.scrlAddWill.Location = New System.Drawing.Point(9, 69)
        Me.scrlAddWill.Name = "scrlAddWill"
        Me.scrlAddWill.Size = New System.Drawing.Size(79, 14)
        Me.scrlAddWill.TabIndex = 47
        '
        'lblAddEnd
        '
        Me.lblAddEnd.AutoSize = True
        Me.lblAddEnd.Location = New System.Drawing.Point(92, 18)
        Me.lblAddEnd.Name = "lblAddEnd"
        Me.lblAddEnd.Size = New System.Drawing.Size(44, 13)
        Me.lblAddEnd.TabIndex = 48
        Me.lblAddEnd.Text = "+End: 0"
        '
        'numLight
        '
        Me.numLight.Location = New System.Drawing.Point(94, 148)
        Me.numLight.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numLight.Name = "numLight"
        Me.numLight.Size = New System.Drawing.Size(80, 20)
        Me.numLight.TabIndex = 73
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(92, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 72
        Me.Label5.Text = "Light:"
        '
        'scrlAddEnd
        '
        Me.scrlAddEnd.LargeChange = 1
        Me.scrlAddEnd.Location = New System.Drawing.Point(95, 34)
        Me.scrlAddEnd.Name = "scrlAddEnd"
        Me.scrlAddEnd.Size = New System.Drawing.Size(79, 14)
        Me.scrlAddEnd.TabIndex = 49
        '
        'lblAddInt
        '
        Me.lblAddInt.AutoSize = True
        Me.lblAddInt.Location = New System.Drawing.Point(92, 56)
        Me.lblAddInt.Name = "lblAddInt"
        Me.lblAddInt.Size = New System.Drawing.Size(34, 13)
        Me.lblAddInt.TabIndex = 50
        Me.lblAddInt.Text = "+Int:0"
        '
        'scrlAddInt
        '
        Me.scrlAddInt.LargeChange = 1
        Me.scrlAddInt.Location = New System.Drawing.Point(95, 69)
        Me.scrlAddInt.Name = "scrlAddInt"
        Me.scrlAddInt.Size = New System.Drawing.Size(79, 14)
        Me.scrlAddInt.TabIndex = 51
        '
        'lblAddSpr
        '
        Me.lblAddSpr.AutoSize = True
        Me.lblAddSpr.Location = New System.Drawing.Point(179, 18)
        Me.lblAddSpr.Name = "lblAddSpr"
        Me.lblAddSpr.Size = New System.Drawing.Size(41, 13)
        Me.lblAddSpr.TabIndex = 52
        Me.lblAddSpr.Text = "+Spr: 0"
        '
        'scrlAddSpr
        '
        Me.scrlAddSpr.LargeChange = 1
        Me.scrlAddSpr.Location = New System.Drawing.Point(182, 34)
        Me.scrlAddSpr.Name = "scrlAddSpr"
        Me.scrlAddSpr.Size = New System.Drawing.Size(79, 14)
        Me.scrlAddSpr.TabIndex = 53
        '
        'lblAddAgi
        '
        Me.lblAddAgi.AutoSize = True
        Me.lblAddAgi.Location = New System.Drawing.Point(179, 56)
        Me.lblAddAgi.Name = "lblAddAgi"
        Me.lblAddAgi.Size = New System.Drawing.Size(40, 13)
        Me.lblAddAgi.TabIndex = 54
        Me.lblAddAgi.Text = "+Agi: 0"
        '
        'scrlAddAgi
        '
        Me.scrlAddAgi.LargeChange = 1
        Me.scrlAddAgi.Location = New System.Drawing.Point(182, 69)
        Me.scrlAddAgi.Name = "scrlAddAgi"
        Me.scrlAddAgi.Size = New System.Drawing.Size(79, 14)
        Me.scrlAddAgi.TabIndex = 55
        '
        'numMP
        '
        Me.numMP.Location = New System.Drawing.Point(94, 105)
        Me.numMP.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numMP.Name = "numMP"
        Me.numMP.Size = New System.Drawing.Size(80, 20)
        Me.numMP.TabIndex = 70
        '
        'lblHPBonus
        '
        Me.lblHPBonus.AutoSize = True
        Me.lblHPBonus.Location = New System.Drawing.Point(6, 89)
        Me.lblHPBonus.Name = "lblHPBonus"
        Me.lblHPBonus.Size = New System.Drawing.Size(25, 13)
        Me.lblHPBonus.TabIndex = 61
        Me.lblHPBonus.Text = "HP:"
        '
        'numHP
        '
        Me.numHP.Location = New System.Drawing.Point(9, 105)
        Me.numHP.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numHP.Name = "numHP"
        Me.numHP.Size = New System.Drawing.Size(79, 20)
        Me.numHP.TabIndex = 69
        '
        'lblMPBonus
        '
        Me.lblMPBonus.AutoSize = True
        Me.lblMPBonus.Location = New System.Drawing.Point(92, 89)
        Me.lblMPBonus.Name = "lblMPBonus"
        Me.lblMPBonus.Size = New System.Drawing.Size(29, 13)
        Me.lblMPBonus.TabIndex = 63
        Me.lblMPBonus.Text = "MP: "
        '
        'gpbItemGraphics
        '
        Me.gpbItemGraphics.Controls.Add(Me.Label35)
        Me.gpbItemGraphics.Controls.Add(Me.HScrollBar1)
        Me.gpbItemGraphics.Location = New System.Drawing.Point(1038, 290)
        Me.gpbItemGraphics.Name = "gpbItemGraphics"
        Me.gpbItemGraphics.Size = New System.Drawing.Size(180, 63)
        Me.gpbItemGraphics.TabIndex = 84
        Me.gpbItemGraphics.TabStop = False
        Me.gpbItemGraphics.Text = "Proyectiles"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(8, 16)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(56, 13)
        Me.Label35.TabIndex = 54
        Me.Label35.Text = "Projectil: 0"
        '
        'HScrollBar1
        '
        Me.HScrollBar1.LargeChange = 1
        Me.HScrollBar1.Location = New System.Drawing.Point(11, 38)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(160, 14)
        Me.HScrollBar1.TabIndex = 50
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(364, 791)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(101, 30)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(471, 791)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(101, 30)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(578, 791)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(101, 30)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'fraSpell
        '
        Me.fraSpell.Controls.Add(Me.scrlSpell)
        Me.fraSpell.Controls.Add(Me.lblSpell)
        Me.fraSpell.Controls.Add(Me.lblSpellName)
        Me.fraSpell.Location = New System.Drawing.Point(1215, 194)
        Me.fraSpell.Name = "fraSpell"
        Me.fraSpell.Size = New System.Drawing.Size(177, 55)
        Me.fraSpell.TabIndex = 8
        Me.fraSpell.TabStop = False
        Me.fraSpell.Text = "Spell Data"
        Me.fraSpell.Visible = False
        '
        'scrlSpell
        '
        Me.scrlSpell.Location = New System.Drawing.Point(49, 30)
        Me.scrlSpell.Maximum = 255
        Me.scrlSpell.Name = "scrlSpell"
        Me.scrlSpell.Size = New System.Drawing.Size(125, 16)
        Me.scrlSpell.TabIndex = 2
        '
        'lblSpell
        '
        Me.lblSpell.AutoSize = True
        Me.lblSpell.Location = New System.Drawing.Point(5, 33)
        Me.lblSpell.Name = "lblSpell"
        Me.lblSpell.Size = New System.Drawing.Size(41, 13)
        Me.lblSpell.TabIndex = 1
        Me.lblSpell.Text = "Num: 0"
        '
        'lblSpellName
        '
        Me.lblSpellName.AutoSize = True
        Me.lblSpellName.Location = New System.Drawing.Point(5, 14)
        Me.lblSpellName.Name = "lblSpellName"
        Me.lblSpellName.Size = New System.Drawing.Size(67, 13)
        Me.lblSpellName.TabIndex = 0
        Me.lblSpellName.Text = "Name: None"
        '
        'fraVitals
        '
        Me.fraVitals.Controls.Add(Me.chkVitalPercentage)
        Me.fraVitals.Controls.Add(Me.cmbVitalMode)
        Me.fraVitals.Controls.Add(Me.scrlVitalMod)
        Me.fraVitals.Controls.Add(Me.lblVitalMod)
        Me.fraVitals.Location = New System.Drawing.Point(1038, 403)
        Me.fraVitals.Name = "fraVitals"
        Me.fraVitals.Size = New System.Drawing.Size(177, 112)
        Me.fraVitals.TabIndex = 9
        Me.fraVitals.TabStop = False
        Me.fraVitals.Text = "Vitals"
        Me.fraVitals.Visible = False
        '
        'chkVitalPercentage
        '
        Me.chkVitalPercentage.AutoSize = True
        Me.chkVitalPercentage.Location = New System.Drawing.Point(84, 17)
        Me.chkVitalPercentage.Name = "chkVitalPercentage"
        Me.chkVitalPercentage.Size = New System.Drawing.Size(87, 17)
        Me.chkVitalPercentage.TabIndex = 78
        Me.chkVitalPercentage.Text = "Percentage?"
        Me.chkVitalPercentage.UseVisualStyleBackColor = True
        '
        'cmbVitalMode
        '
        Me.cmbVitalMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVitalMode.FormattingEnabled = True
        Me.cmbVitalMode.Items.AddRange(New Object() {"HP", "MP", "EXP"})
        Me.cmbVitalMode.Location = New System.Drawing.Point(8, 37)
        Me.cmbVitalMode.Name = "cmbVitalMode"
        Me.cmbVitalMode.Size = New System.Drawing.Size(157, 21)
        Me.cmbVitalMode.TabIndex = 38
        '
        'scrlVitalMod
        '
        Me.scrlVitalMod.LargeChange = 1
        Me.scrlVitalMod.Location = New System.Drawing.Point(11, 83)
        Me.scrlVitalMod.Maximum = 32000
        Me.scrlVitalMod.Name = "scrlVitalMod"
        Me.scrlVitalMod.Size = New System.Drawing.Size(154, 17)
        Me.scrlVitalMod.TabIndex = 2
        '
        'lblVitalMod
        '
        Me.lblVitalMod.AutoSize = True
        Me.lblVitalMod.Location = New System.Drawing.Point(8, 65)
        Me.lblVitalMod.Name = "lblVitalMod"
        Me.lblVitalMod.Size = New System.Drawing.Size(63, 13)
        Me.lblVitalMod.TabIndex = 0
        Me.lblVitalMod.Text = "Vital Mod: 0"
        '
        'tmrPaperdoll
        '
        Me.tmrPaperdoll.Enabled = True
        Me.tmrPaperdoll.Interval = 10
        '
        'gpbProjectil
        '
        Me.gpbProjectil.Controls.Add(Me.lblProjectil)
        Me.gpbProjectil.Controls.Add(Me.scrlProjectil)
        Me.gpbProjectil.Location = New System.Drawing.Point(1038, 549)
        Me.gpbProjectil.Name = "gpbProjectil"
        Me.gpbProjectil.Size = New System.Drawing.Size(175, 63)
        Me.gpbProjectil.TabIndex = 10
        Me.gpbProjectil.TabStop = False
        Me.gpbProjectil.Text = "Proyectiles"
        '
        'lblProjectil
        '
        Me.lblProjectil.AutoSize = True
        Me.lblProjectil.Location = New System.Drawing.Point(8, 16)
        Me.lblProjectil.Name = "lblProjectil"
        Me.lblProjectil.Size = New System.Drawing.Size(56, 13)
        Me.lblProjectil.TabIndex = 54
        Me.lblProjectil.Text = "Projectil: 0"
        '
        'scrlProjectil
        '
        Me.scrlProjectil.LargeChange = 1
        Me.scrlProjectil.Location = New System.Drawing.Point(11, 38)
        Me.scrlProjectil.Name = "scrlProjectil"
        Me.scrlProjectil.Size = New System.Drawing.Size(152, 14)
        Me.scrlProjectil.TabIndex = 50
        '
        'fraWarp
        '
        Me.fraWarp.Controls.Add(Me.scrlWarpMap)
        Me.fraWarp.Controls.Add(Me.lblWarpMap)
        Me.fraWarp.Controls.Add(Me.scrlWarpY)
        Me.fraWarp.Controls.Add(Me.lblWarpY)
        Me.fraWarp.Controls.Add(Me.scrlWarpX)
        Me.fraWarp.Controls.Add(Me.lblWarpX)
        Me.fraWarp.Location = New System.Drawing.Point(1038, 616)
        Me.fraWarp.Name = "fraWarp"
        Me.fraWarp.Size = New System.Drawing.Size(175, 91)
        Me.fraWarp.TabIndex = 11
        Me.fraWarp.TabStop = False
        Me.fraWarp.Text = "Warp Data"
        Me.fraWarp.Visible = False
        '
        'scrlWarpMap
        '
        Me.scrlWarpMap.Location = New System.Drawing.Point(50, 22)
        Me.scrlWarpMap.Maximum = 255
        Me.scrlWarpMap.Name = "scrlWarpMap"
        Me.scrlWarpMap.Size = New System.Drawing.Size(115, 13)
        Me.scrlWarpMap.TabIndex = 4
        '
        'lblWarpMap
        '
        Me.lblWarpMap.AutoSize = True
        Me.lblWarpMap.Location = New System.Drawing.Point(10, 22)
        Me.lblWarpMap.Name = "lblWarpMap"
        Me.lblWarpMap.Size = New System.Drawing.Size(37, 13)
        Me.lblWarpMap.TabIndex = 3
        Me.lblWarpMap.Text = "Map:0"
        '
        'scrlWarpY
        '
        Me.scrlWarpY.Location = New System.Drawing.Point(50, 68)
        Me.scrlWarpY.Name = "scrlWarpY"
        Me.scrlWarpY.Size = New System.Drawing.Size(115, 13)
        Me.scrlWarpY.TabIndex = 2
        '
        'lblWarpY
        '
        Me.lblWarpY.AutoSize = True
        Me.lblWarpY.Location = New System.Drawing.Point(10, 68)
        Me.lblWarpY.Name = "lblWarpY"
        Me.lblWarpY.Size = New System.Drawing.Size(26, 13)
        Me.lblWarpY.TabIndex = 1
        Me.lblWarpY.Text = "Y: 0"
        '
        'scrlWarpX
        '
        Me.scrlWarpX.Location = New System.Drawing.Point(50, 46)
        Me.scrlWarpX.Name = "scrlWarpX"
        Me.scrlWarpX.Size = New System.Drawing.Size(115, 13)
        Me.scrlWarpX.TabIndex = 2
        '
        'lblWarpX
        '
        Me.lblWarpX.AutoSize = True
        Me.lblWarpX.Location = New System.Drawing.Point(10, 46)
        Me.lblWarpX.Name = "lblWarpX"
        Me.lblWarpX.Size = New System.Drawing.Size(26, 13)
        Me.lblWarpX.TabIndex = 1
        Me.lblWarpX.Text = "X: 0"
        '
        'numSlot
        '
        Me.numSlot.Location = New System.Drawing.Point(1056, 378)
        Me.numSlot.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.numSlot.Name = "numSlot"
        Me.numSlot.Size = New System.Drawing.Size(70, 20)
        Me.numSlot.TabIndex = 70
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(1053, 362)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 13)
        Me.Label4.TabIndex = 69
        Me.Label4.Text = "Amount"
        '
        'cmbRecipe
        '
        Me.cmbRecipe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecipe.FormattingEnabled = True
        Me.cmbRecipe.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbRecipe.Location = New System.Drawing.Point(1223, 356)
        Me.cmbRecipe.Name = "cmbRecipe"
        Me.cmbRecipe.Size = New System.Drawing.Size(177, 21)
        Me.cmbRecipe.TabIndex = 71
        '
        'cmbAchievements
        '
        Me.cmbAchievements.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAchievements.FormattingEnabled = True
        Me.cmbAchievements.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbAchievements.Location = New System.Drawing.Point(1215, 84)
        Me.cmbAchievements.Name = "cmbAchievements"
        Me.cmbAchievements.Size = New System.Drawing.Size(177, 21)
        Me.cmbAchievements.TabIndex = 72
        '
        'cmbBuffs
        '
        Me.cmbBuffs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuffs.FormattingEnabled = True
        Me.cmbBuffs.Items.AddRange(New Object() {"None", "HealHP", "HealMP", "Defense", "Damage", "Magic", "Confused", "Blindness", "Mute", "Burned", "Freezing", "Tired"})
        Me.cmbBuffs.Location = New System.Drawing.Point(1224, 271)
        Me.cmbBuffs.Name = "cmbBuffs"
        Me.cmbBuffs.Size = New System.Drawing.Size(177, 21)
        Me.cmbBuffs.TabIndex = 73
        '
        'cmbNpc
        '
        Me.cmbNpc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNpc.FormattingEnabled = True
        Me.cmbNpc.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbNpc.Location = New System.Drawing.Point(1223, 313)
        Me.cmbNpc.Name = "cmbNpc"
        Me.cmbNpc.Size = New System.Drawing.Size(177, 21)
        Me.cmbNpc.TabIndex = 74
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(1220, 256)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(34, 13)
        Me.Label16.TabIndex = 75
        Me.Label16.Text = "Buffs:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(1220, 297)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(37, 13)
        Me.Label17.TabIndex = 76
        Me.Label17.Text = "NPCs:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(1221, 340)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(45, 13)
        Me.Label18.TabIndex = 77
        Me.Label18.Text = "Receta:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(1212, 68)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(37, 13)
        Me.Label19.TabIndex = 78
        Me.Label19.Text = "Logro:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(1212, 111)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(50, 13)
        Me.Label20.TabIndex = 80
        Me.Label20.Text = "Especial:"
        '
        'cmbSpecial
        '
        Me.cmbSpecial.AutoCompleteCustomSource.AddRange(New String() {"Ninguno", "Shop"})
        Me.cmbSpecial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpecial.FormattingEnabled = True
        Me.cmbSpecial.Items.AddRange(New Object() {"Ninguno", "Shop", "Summon", "Experience", "Polymorphism", "Reset Stats", "Damage Skin", "Dye Coupon", "Haircut Coupon", "World Bless", "Projectil Skin", "Emoji Pack", "Bank Expansion", "Profession Reset", "Haircut", "Mole Skin"})
        Me.cmbSpecial.Location = New System.Drawing.Point(1215, 127)
        Me.cmbSpecial.Name = "cmbSpecial"
        Me.cmbSpecial.Size = New System.Drawing.Size(177, 21)
        Me.cmbSpecial.TabIndex = 79
        '
        'numBuffDuration
        '
        Me.numBuffDuration.Location = New System.Drawing.Point(1135, 378)
        Me.numBuffDuration.Maximum = New Decimal(New Integer() {255000, 0, 0, 0})
        Me.numBuffDuration.Name = "numBuffDuration"
        Me.numBuffDuration.Size = New System.Drawing.Size(66, 20)
        Me.numBuffDuration.TabIndex = 82
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(1132, 362)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(47, 13)
        Me.Label22.TabIndex = 81
        Me.Label22.Text = "Duration"
        '
        'numBuffInterval
        '
        Me.numBuffInterval.Location = New System.Drawing.Point(1215, 25)
        Me.numBuffInterval.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numBuffInterval.Name = "numBuffInterval"
        Me.numBuffInterval.Size = New System.Drawing.Size(70, 20)
        Me.numBuffInterval.TabIndex = 84
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(1212, 9)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(42, 13)
        Me.Label23.TabIndex = 83
        Me.Label23.Text = "Interval"
        '
        'cmbScript
        '
        Me.cmbScript.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScript.FormattingEnabled = True
        Me.cmbScript.Items.AddRange(New Object() {"None", "Weapon", "Armor", "Helmet", "Legs", "Cape", "Glove", "Ring", "Mask", "Shoulder", "Earrings", "Necklace", "Book", "Belt", "Mount", "Shoes", "Shield", "Consume", "Key", "Script", "Spell", "Recipe", "Arrow", "Warp", "PVP", "Buffs", "Bait", "Master", "Special", "Forge", "Insect", "Combo", "Enhancement", "Giftbox"})
        Me.cmbScript.Location = New System.Drawing.Point(1223, 396)
        Me.cmbScript.Name = "cmbScript"
        Me.cmbScript.Size = New System.Drawing.Size(178, 21)
        Me.cmbScript.TabIndex = 100
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(1221, 380)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(37, 13)
        Me.Label50.TabIndex = 101
        Me.Label50.Text = "Script:"
        '
        'frmItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1405, 842)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.cmbScript)
        Me.Controls.Add(Me.numBuffInterval)
        Me.Controls.Add(Me.gpbItemGraphics)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.numBuffDuration)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.cmbSpecial)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.cmbNpc)
        Me.Controls.Add(Me.cmbBuffs)
        Me.Controls.Add(Me.cmbAchievements)
        Me.Controls.Add(Me.cmbRecipe)
        Me.Controls.Add(Me.numSlot)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.fraWarp)
        Me.Controls.Add(Me.gpbProjectil)
        Me.Controls.Add(Me.fraVitals)
        Me.Controls.Add(Me.fraSpell)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.fraEquipment)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmItem"
        Me.Text = "frmEditor_Item"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numSpecialSalePrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlInfo.PerformLayout()
        CType(Me.numTexture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSalePrice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.numHonorReq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStatReq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelReq, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraEquipment.ResumeLayout(False)
        Me.fraEquipment.PerformLayout()
        CType(Me.numBleedingDamage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numExpPenalty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBronzeSkull, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSkull, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDodge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAvoidDodge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numFishingLuck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.numMPReduction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraElements.ResumeLayout(False)
        Me.fraElements.PerformLayout()
        CType(Me.numElementChance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numElement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbPaperdollGraphics.ResumeLayout(False)
        Me.gpbPaperdollGraphics.PerformLayout()
        CType(Me.picPaperdoll, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbWeapon.ResumeLayout(False)
        Me.gpbWeapon.PerformLayout()
        CType(Me.numDamage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbStats.ResumeLayout(False)
        Me.gpbStats.PerformLayout()
        CType(Me.numMoleHp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLootMagnet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEXPPenaltyReduction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLuck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMagicDefense, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDefense, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEnhancement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMpRegen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHPRegen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCritical, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbItemGraphics.ResumeLayout(False)
        Me.gpbItemGraphics.PerformLayout()
        Me.fraSpell.ResumeLayout(False)
        Me.fraSpell.PerformLayout()
        Me.fraVitals.ResumeLayout(False)
        Me.fraVitals.PerformLayout()
        Me.gpbProjectil.ResumeLayout(False)
        Me.gpbProjectil.PerformLayout()
        Me.fraWarp.ResumeLayout(False)
        Me.fraWarp.PerformLayout()
        CType(Me.numSlot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBuffDuration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBuffInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

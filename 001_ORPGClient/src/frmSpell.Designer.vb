<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpell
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
        Me.txtESName = New System.Windows.Forms.TextBox()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.picSprite = New System.Windows.Forms.PictureBox()
        Me.scrlIcon = New System.Windows.Forms.HScrollBar()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.scrlMP = New System.Windows.Forms.HScrollBar()
        Me.numHPCost = New System.Windows.Forms.NumericUpDown()
        Me.scrlLevel = New System.Windows.Forms.HScrollBar()
        Me.scrlAccess = New System.Windows.Forms.HScrollBar()
        Me.cmbClass = New System.Windows.Forms.ComboBox()
        Me.scrlCast = New System.Windows.Forms.HScrollBar()
        Me.scrlCool = New System.Windows.Forms.HScrollBar()
        Me.scrlMap = New System.Windows.Forms.HScrollBar()
        Me.scrlX = New System.Windows.Forms.HScrollBar()
        Me.scrlY = New System.Windows.Forms.HScrollBar()
        Me.scrlDir = New System.Windows.Forms.HScrollBar()
        Me.numVital = New System.Windows.Forms.NumericUpDown()
        Me.cmbFrame = New System.Windows.Forms.ComboBox()
        Me.cmbBuffType = New System.Windows.Forms.ComboBox()
        Me.cmbStat = New System.Windows.Forms.ComboBox()
        Me.cmbCase = New System.Windows.Forms.ComboBox()
        Me.chkElementBased = New System.Windows.Forms.CheckBox()
        Me.chkClassBasic = New System.Windows.Forms.CheckBox()
        Me.chkCastWalking = New System.Windows.Forms.CheckBox()
        Me.scrlDuration = New System.Windows.Forms.HScrollBar()
        Me.scrlInterval = New System.Windows.Forms.HScrollBar()
        Me.scrlRange = New System.Windows.Forms.HScrollBar()
        Me.scrlNext = New System.Windows.Forms.HScrollBar()
        Me.scrlUses = New System.Windows.Forms.HScrollBar()
        Me.scrlMaxMob = New System.Windows.Forms.HScrollBar()
        Me.chkAOE = New System.Windows.Forms.CheckBox()
        Me.scrlAOE = New System.Windows.Forms.HScrollBar()
        Me.scrlAnimCast = New System.Windows.Forms.HScrollBar()
        Me.scrlAnim = New System.Windows.Forms.HScrollBar()
        Me.scrlStun = New System.Windows.Forms.HScrollBar()
        Me.cmbProjectil = New System.Windows.Forms.ComboBox()
        Me.numEffectChance = New System.Windows.Forms.NumericUpDown()
        Me.chkMaster = New System.Windows.Forms.CheckBox()
        Me.cmbMaster = New System.Windows.Forms.ComboBox()
        Me.cmbMasterCard = New System.Windows.Forms.ComboBox()
        Me.cmbAchievement = New System.Windows.Forms.ComboBox()
        Me.cmbSpellLink = New System.Windows.Forms.ComboBox()
        Me.cmbFrameCast = New System.Windows.Forms.ComboBox()
        Me.numChanceValue = New System.Windows.Forms.NumericUpDown()
        Me.cmbChanceType = New System.Windows.Forms.ComboBox()
        Me.numMasterAP = New System.Windows.Forms.NumericUpDown()
        Me.cmbMasterStar = New System.Windows.Forms.ComboBox()
        Me.cmbDamageCount = New System.Windows.Forms.ComboBox()
        Me.numProjectilCost = New System.Windows.Forms.NumericUpDown()
        Me.numStopDuration = New System.Windows.Forms.NumericUpDown()
        Me.chkCutGrass = New System.Windows.Forms.CheckBox()
        Me.chkDirBased = New System.Windows.Forms.CheckBox()
        Me.chkCanUseWithTools = New System.Windows.Forms.CheckBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.picSprite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHPCost, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numVital, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEffectChance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numChanceValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMasterAP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numProjectilCost, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStopDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(200, 550)
        Me.lstIndex.TabIndex = 0
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(220, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(200, 20)
        Me.txtName.TabIndex = 1
        '
        'txtESName
        '
        Me.txtESName.Location = New System.Drawing.Point(220, 38)
        Me.txtESName.Name = "txtESName"
        Me.txtESName.Size = New System.Drawing.Size(200, 20)
        Me.txtESName.TabIndex = 2
        '
        'txtDesc
        '
        Me.txtDesc.Multiline = True
        Me.txtDesc.Location = New System.Drawing.Point(220, 64)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(200, 60)
        Me.txtDesc.TabIndex = 3
        '
        'picSprite
        '
        Me.picSprite.BackColor = System.Drawing.Color.Black
        Me.picSprite.TabStop = False
        Me.picSprite.Location = New System.Drawing.Point(220, 130)
        Me.picSprite.Name = "picSprite"
        Me.picSprite.Size = New System.Drawing.Size(32, 32)
        Me.picSprite.TabIndex = 4
        '
        'scrlIcon
        '
        Me.scrlIcon.LargeChange = 1
        Me.scrlIcon.Maximum = 1000
        Me.scrlIcon.Location = New System.Drawing.Point(220, 168)
        Me.scrlIcon.Name = "scrlIcon"
        Me.scrlIcon.Size = New System.Drawing.Size(200, 17)
        Me.scrlIcon.TabIndex = 5
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(220, 191)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(200, 21)
        Me.cmbType.TabIndex = 6
        '
        'scrlMP
        '
        Me.scrlMP.LargeChange = 1
        Me.scrlMP.Maximum = 32767
        Me.scrlMP.Location = New System.Drawing.Point(220, 218)
        Me.scrlMP.Name = "scrlMP"
        Me.scrlMP.Size = New System.Drawing.Size(200, 17)
        Me.scrlMP.TabIndex = 7
        '
        'numHPCost
        '
        Me.numHPCost.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.numHPCost.Location = New System.Drawing.Point(220, 241)
        Me.numHPCost.Name = "numHPCost"
        Me.numHPCost.Size = New System.Drawing.Size(200, 20)
        Me.numHPCost.TabIndex = 8
        '
        'scrlLevel
        '
        Me.scrlLevel.LargeChange = 1
        Me.scrlLevel.Maximum = 1000
        Me.scrlLevel.Location = New System.Drawing.Point(220, 267)
        Me.scrlLevel.Name = "scrlLevel"
        Me.scrlLevel.Size = New System.Drawing.Size(200, 17)
        Me.scrlLevel.TabIndex = 9
        '
        'scrlAccess
        '
        Me.scrlAccess.LargeChange = 1
        Me.scrlAccess.Maximum = 255
        Me.scrlAccess.Location = New System.Drawing.Point(220, 290)
        Me.scrlAccess.Name = "scrlAccess"
        Me.scrlAccess.Size = New System.Drawing.Size(200, 17)
        Me.scrlAccess.TabIndex = 10
        '
        'cmbClass
        '
        Me.cmbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClass.FormattingEnabled = True
        Me.cmbClass.Location = New System.Drawing.Point(220, 313)
        Me.cmbClass.Name = "cmbClass"
        Me.cmbClass.Size = New System.Drawing.Size(200, 21)
        Me.cmbClass.TabIndex = 11
        '
        'scrlCast
        '
        Me.scrlCast.LargeChange = 1
        Me.scrlCast.Maximum = 60000
        Me.scrlCast.Location = New System.Drawing.Point(220, 340)
        Me.scrlCast.Name = "scrlCast"
        Me.scrlCast.Size = New System.Drawing.Size(200, 17)
        Me.scrlCast.TabIndex = 12
        '
        'scrlCool
        '
        Me.scrlCool.LargeChange = 1
        Me.scrlCool.Maximum = 60000
        Me.scrlCool.Location = New System.Drawing.Point(220, 363)
        Me.scrlCool.Name = "scrlCool"
        Me.scrlCool.Size = New System.Drawing.Size(200, 17)
        Me.scrlCool.TabIndex = 13
        '
        'scrlMap
        '
        Me.scrlMap.LargeChange = 1
        Me.scrlMap.Maximum = 300
        Me.scrlMap.Location = New System.Drawing.Point(220, 386)
        Me.scrlMap.Name = "scrlMap"
        Me.scrlMap.Size = New System.Drawing.Size(200, 17)
        Me.scrlMap.TabIndex = 14
        '
        'scrlX
        '
        Me.scrlX.LargeChange = 1
        Me.scrlX.Maximum = 255
        Me.scrlX.Location = New System.Drawing.Point(220, 409)
        Me.scrlX.Name = "scrlX"
        Me.scrlX.Size = New System.Drawing.Size(200, 17)
        Me.scrlX.TabIndex = 15
        '
        'scrlY
        '
        Me.scrlY.LargeChange = 1
        Me.scrlY.Maximum = 255
        Me.scrlY.Location = New System.Drawing.Point(220, 432)
        Me.scrlY.Name = "scrlY"
        Me.scrlY.Size = New System.Drawing.Size(200, 17)
        Me.scrlY.TabIndex = 16
        '
        'scrlDir
        '
        Me.scrlDir.LargeChange = 1
        Me.scrlDir.Maximum = 3
        Me.scrlDir.Location = New System.Drawing.Point(220, 455)
        Me.scrlDir.Name = "scrlDir"
        Me.scrlDir.Size = New System.Drawing.Size(200, 17)
        Me.scrlDir.TabIndex = 17
        '
        'numVital
        '
        Me.numVital.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.numVital.Location = New System.Drawing.Point(220, 478)
        Me.numVital.Name = "numVital"
        Me.numVital.Size = New System.Drawing.Size(200, 20)
        Me.numVital.TabIndex = 18
        '
        'cmbFrame
        '
        Me.cmbFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrame.FormattingEnabled = True
        Me.cmbFrame.Location = New System.Drawing.Point(428, 12)
        Me.cmbFrame.Name = "cmbFrame"
        Me.cmbFrame.Size = New System.Drawing.Size(200, 21)
        Me.cmbFrame.TabIndex = 19
        '
        'cmbBuffType
        '
        Me.cmbBuffType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuffType.FormattingEnabled = True
        Me.cmbBuffType.Location = New System.Drawing.Point(428, 39)
        Me.cmbBuffType.Name = "cmbBuffType"
        Me.cmbBuffType.Size = New System.Drawing.Size(200, 21)
        Me.cmbBuffType.TabIndex = 20
        '
        'cmbStat
        '
        Me.cmbStat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStat.FormattingEnabled = True
        Me.cmbStat.Items.AddRange(New Object() {"None", "strength", "endurance", "spirit", "vitality", "intelligence", "agility"})
        Me.cmbStat.Location = New System.Drawing.Point(428, 66)
        Me.cmbStat.Name = "cmbStat"
        Me.cmbStat.Size = New System.Drawing.Size(200, 21)
        Me.cmbStat.TabIndex = 21
        '
        'cmbCase
        '
        Me.cmbCase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCase.FormattingEnabled = True
        Me.cmbCase.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbCase.Location = New System.Drawing.Point(428, 93)
        Me.cmbCase.Name = "cmbCase"
        Me.cmbCase.Size = New System.Drawing.Size(200, 21)
        Me.cmbCase.TabIndex = 22
        '
        'chkElementBased
        '
        Me.chkElementBased.AutoSize = True
        Me.chkElementBased.Text = "Element Based"
        Me.chkElementBased.UseVisualStyleBackColor = True
        Me.chkElementBased.Location = New System.Drawing.Point(428, 120)
        Me.chkElementBased.Name = "chkElementBased"
        Me.chkElementBased.Size = New System.Drawing.Size(200, 17)
        Me.chkElementBased.TabIndex = 23
        '
        'chkClassBasic
        '
        Me.chkClassBasic.AutoSize = True
        Me.chkClassBasic.Text = "Class Basic"
        Me.chkClassBasic.UseVisualStyleBackColor = True
        Me.chkClassBasic.Location = New System.Drawing.Point(428, 143)
        Me.chkClassBasic.Name = "chkClassBasic"
        Me.chkClassBasic.Size = New System.Drawing.Size(200, 17)
        Me.chkClassBasic.TabIndex = 24
        '
        'chkCastWalking
        '
        Me.chkCastWalking.AutoSize = True
        Me.chkCastWalking.Text = "Cast Walking"
        Me.chkCastWalking.UseVisualStyleBackColor = True
        Me.chkCastWalking.Location = New System.Drawing.Point(428, 166)
        Me.chkCastWalking.Name = "chkCastWalking"
        Me.chkCastWalking.Size = New System.Drawing.Size(200, 17)
        Me.chkCastWalking.TabIndex = 25
        '
        'scrlDuration
        '
        Me.scrlDuration.LargeChange = 1
        Me.scrlDuration.Maximum = 65535
        Me.scrlDuration.Location = New System.Drawing.Point(428, 189)
        Me.scrlDuration.Name = "scrlDuration"
        Me.scrlDuration.Size = New System.Drawing.Size(200, 17)
        Me.scrlDuration.TabIndex = 26
        '
        'scrlInterval
        '
        Me.scrlInterval.LargeChange = 1
        Me.scrlInterval.Maximum = 65535
        Me.scrlInterval.Location = New System.Drawing.Point(428, 212)
        Me.scrlInterval.Name = "scrlInterval"
        Me.scrlInterval.Size = New System.Drawing.Size(200, 17)
        Me.scrlInterval.TabIndex = 27
        '
        'scrlRange
        '
        Me.scrlRange.LargeChange = 1
        Me.scrlRange.Maximum = 255
        Me.scrlRange.Location = New System.Drawing.Point(428, 235)
        Me.scrlRange.Name = "scrlRange"
        Me.scrlRange.Size = New System.Drawing.Size(200, 17)
        Me.scrlRange.TabIndex = 28
        '
        'scrlNext
        '
        Me.scrlNext.LargeChange = 1
        Me.scrlNext.Maximum = 255
        Me.scrlNext.Location = New System.Drawing.Point(428, 258)
        Me.scrlNext.Name = "scrlNext"
        Me.scrlNext.Size = New System.Drawing.Size(200, 17)
        Me.scrlNext.TabIndex = 29
        '
        'scrlUses
        '
        Me.scrlUses.LargeChange = 1
        Me.scrlUses.Maximum = 32767
        Me.scrlUses.Location = New System.Drawing.Point(428, 281)
        Me.scrlUses.Name = "scrlUses"
        Me.scrlUses.Size = New System.Drawing.Size(200, 17)
        Me.scrlUses.TabIndex = 30
        '
        'scrlMaxMob
        '
        Me.scrlMaxMob.LargeChange = 1
        Me.scrlMaxMob.Maximum = 255
        Me.scrlMaxMob.Location = New System.Drawing.Point(428, 304)
        Me.scrlMaxMob.Name = "scrlMaxMob"
        Me.scrlMaxMob.Size = New System.Drawing.Size(200, 17)
        Me.scrlMaxMob.TabIndex = 31
        '
        'chkAOE
        '
        Me.chkAOE.AutoSize = True
        Me.chkAOE.Text = "AoE"
        Me.chkAOE.UseVisualStyleBackColor = True
        Me.chkAOE.Location = New System.Drawing.Point(428, 327)
        Me.chkAOE.Name = "chkAOE"
        Me.chkAOE.Size = New System.Drawing.Size(200, 17)
        Me.chkAOE.TabIndex = 32
        '
        'scrlAOE
        '
        Me.scrlAOE.LargeChange = 1
        Me.scrlAOE.Maximum = 255
        Me.scrlAOE.Location = New System.Drawing.Point(428, 350)
        Me.scrlAOE.Name = "scrlAOE"
        Me.scrlAOE.Size = New System.Drawing.Size(200, 17)
        Me.scrlAOE.TabIndex = 33
        '
        'scrlAnimCast
        '
        Me.scrlAnimCast.LargeChange = 1
        Me.scrlAnimCast.Maximum = 255
        Me.scrlAnimCast.Location = New System.Drawing.Point(428, 373)
        Me.scrlAnimCast.Name = "scrlAnimCast"
        Me.scrlAnimCast.Size = New System.Drawing.Size(200, 17)
        Me.scrlAnimCast.TabIndex = 34
        '
        'scrlAnim
        '
        Me.scrlAnim.LargeChange = 1
        Me.scrlAnim.Maximum = 255
        Me.scrlAnim.Location = New System.Drawing.Point(428, 396)
        Me.scrlAnim.Name = "scrlAnim"
        Me.scrlAnim.Size = New System.Drawing.Size(200, 17)
        Me.scrlAnim.TabIndex = 35
        '
        'scrlStun
        '
        Me.scrlStun.LargeChange = 1
        Me.scrlStun.Maximum = 65535
        Me.scrlStun.Location = New System.Drawing.Point(428, 419)
        Me.scrlStun.Name = "scrlStun"
        Me.scrlStun.Size = New System.Drawing.Size(200, 17)
        Me.scrlStun.TabIndex = 36
        '
        'cmbProjectil
        '
        Me.cmbProjectil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProjectil.FormattingEnabled = True
        Me.cmbProjectil.Location = New System.Drawing.Point(428, 442)
        Me.cmbProjectil.Name = "cmbProjectil"
        Me.cmbProjectil.Size = New System.Drawing.Size(200, 21)
        Me.cmbProjectil.TabIndex = 37
        '
        'numEffectChance
        '
        Me.numEffectChance.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numEffectChance.Location = New System.Drawing.Point(428, 469)
        Me.numEffectChance.Name = "numEffectChance"
        Me.numEffectChance.Size = New System.Drawing.Size(200, 20)
        Me.numEffectChance.TabIndex = 38
        '
        'chkMaster
        '
        Me.chkMaster.AutoSize = True
        Me.chkMaster.Text = "Master"
        Me.chkMaster.UseVisualStyleBackColor = True
        Me.chkMaster.Location = New System.Drawing.Point(428, 495)
        Me.chkMaster.Name = "chkMaster"
        Me.chkMaster.Size = New System.Drawing.Size(200, 17)
        Me.chkMaster.TabIndex = 39
        '
        'cmbMaster
        '
        Me.cmbMaster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMaster.FormattingEnabled = True
        Me.cmbMaster.Location = New System.Drawing.Point(636, 12)
        Me.cmbMaster.Name = "cmbMaster"
        Me.cmbMaster.Size = New System.Drawing.Size(200, 21)
        Me.cmbMaster.TabIndex = 40
        '
        'cmbMasterCard
        '
        Me.cmbMasterCard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMasterCard.FormattingEnabled = True
        Me.cmbMasterCard.Location = New System.Drawing.Point(636, 39)
        Me.cmbMasterCard.Name = "cmbMasterCard"
        Me.cmbMasterCard.Size = New System.Drawing.Size(200, 21)
        Me.cmbMasterCard.TabIndex = 41
        '
        'cmbAchievement
        '
        Me.cmbAchievement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAchievement.FormattingEnabled = True
        Me.cmbAchievement.Location = New System.Drawing.Point(636, 66)
        Me.cmbAchievement.Name = "cmbAchievement"
        Me.cmbAchievement.Size = New System.Drawing.Size(200, 21)
        Me.cmbAchievement.TabIndex = 42
        '
        'cmbSpellLink
        '
        Me.cmbSpellLink.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpellLink.FormattingEnabled = True
        Me.cmbSpellLink.Location = New System.Drawing.Point(636, 93)
        Me.cmbSpellLink.Name = "cmbSpellLink"
        Me.cmbSpellLink.Size = New System.Drawing.Size(200, 21)
        Me.cmbSpellLink.TabIndex = 43
        '
        'cmbFrameCast
        '
        Me.cmbFrameCast.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrameCast.FormattingEnabled = True
        Me.cmbFrameCast.Location = New System.Drawing.Point(636, 120)
        Me.cmbFrameCast.Name = "cmbFrameCast"
        Me.cmbFrameCast.Size = New System.Drawing.Size(200, 21)
        Me.cmbFrameCast.TabIndex = 44
        '
        'numChanceValue
        '
        Me.numChanceValue.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numChanceValue.Location = New System.Drawing.Point(636, 147)
        Me.numChanceValue.Name = "numChanceValue"
        Me.numChanceValue.Size = New System.Drawing.Size(200, 20)
        Me.numChanceValue.TabIndex = 45
        '
        'cmbChanceType
        '
        Me.cmbChanceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChanceType.FormattingEnabled = True
        Me.cmbChanceType.Location = New System.Drawing.Point(636, 173)
        Me.cmbChanceType.Name = "cmbChanceType"
        Me.cmbChanceType.Size = New System.Drawing.Size(200, 21)
        Me.cmbChanceType.TabIndex = 46
        '
        'numMasterAP
        '
        Me.numMasterAP.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numMasterAP.Location = New System.Drawing.Point(636, 200)
        Me.numMasterAP.Name = "numMasterAP"
        Me.numMasterAP.Size = New System.Drawing.Size(200, 20)
        Me.numMasterAP.TabIndex = 47
        '
        'cmbMasterStar
        '
        Me.cmbMasterStar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMasterStar.FormattingEnabled = True
        Me.cmbMasterStar.Location = New System.Drawing.Point(636, 226)
        Me.cmbMasterStar.Name = "cmbMasterStar"
        Me.cmbMasterStar.Size = New System.Drawing.Size(200, 21)
        Me.cmbMasterStar.TabIndex = 48
        '
        'cmbDamageCount
        '
        Me.cmbDamageCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDamageCount.FormattingEnabled = True
        Me.cmbDamageCount.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbDamageCount.Location = New System.Drawing.Point(636, 253)
        Me.cmbDamageCount.Name = "cmbDamageCount"
        Me.cmbDamageCount.Size = New System.Drawing.Size(200, 21)
        Me.cmbDamageCount.TabIndex = 49
        '
        'numProjectilCost
        '
        Me.numProjectilCost.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numProjectilCost.Location = New System.Drawing.Point(636, 280)
        Me.numProjectilCost.Name = "numProjectilCost"
        Me.numProjectilCost.Size = New System.Drawing.Size(200, 20)
        Me.numProjectilCost.TabIndex = 50
        '
        'numStopDuration
        '
        Me.numStopDuration.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.numStopDuration.Location = New System.Drawing.Point(636, 306)
        Me.numStopDuration.Name = "numStopDuration"
        Me.numStopDuration.Size = New System.Drawing.Size(200, 20)
        Me.numStopDuration.TabIndex = 51
        '
        'chkCutGrass
        '
        Me.chkCutGrass.AutoSize = True
        Me.chkCutGrass.Text = "Cut Grass"
        Me.chkCutGrass.UseVisualStyleBackColor = True
        Me.chkCutGrass.Location = New System.Drawing.Point(636, 332)
        Me.chkCutGrass.Name = "chkCutGrass"
        Me.chkCutGrass.Size = New System.Drawing.Size(200, 17)
        Me.chkCutGrass.TabIndex = 52
        '
        'chkDirBased
        '
        Me.chkDirBased.AutoSize = True
        Me.chkDirBased.Text = "Dir Based"
        Me.chkDirBased.UseVisualStyleBackColor = True
        Me.chkDirBased.Location = New System.Drawing.Point(636, 355)
        Me.chkDirBased.Name = "chkDirBased"
        Me.chkDirBased.Size = New System.Drawing.Size(200, 17)
        Me.chkDirBased.TabIndex = 53
        '
        'chkCanUseWithTools
        '
        Me.chkCanUseWithTools.AutoSize = True
        Me.chkCanUseWithTools.Text = "Use With Tools"
        Me.chkCanUseWithTools.UseVisualStyleBackColor = True
        Me.chkCanUseWithTools.Location = New System.Drawing.Point(636, 378)
        Me.chkCanUseWithTools.Name = "chkCanUseWithTools"
        Me.chkCanUseWithTools.Size = New System.Drawing.Size(200, 17)
        Me.chkCanUseWithTools.TabIndex = 54
        '
        'cmdSave
        '
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        Me.cmdSave.Location = New System.Drawing.Point(220, 530)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(120, 32)
        Me.cmdSave.TabIndex = 55
        '
        'cmdClose
        '
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        Me.cmdClose.Location = New System.Drawing.Point(348, 530)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(120, 32)
        Me.cmdClose.TabIndex = 56
        '
        'frmSpell
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 574)
        Me.Controls.Add(Me.lstIndex)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.txtESName)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.picSprite)
        Me.Controls.Add(Me.scrlIcon)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.scrlMP)
        Me.Controls.Add(Me.numHPCost)
        Me.Controls.Add(Me.scrlLevel)
        Me.Controls.Add(Me.scrlAccess)
        Me.Controls.Add(Me.cmbClass)
        Me.Controls.Add(Me.scrlCast)
        Me.Controls.Add(Me.scrlCool)
        Me.Controls.Add(Me.scrlMap)
        Me.Controls.Add(Me.scrlX)
        Me.Controls.Add(Me.scrlY)
        Me.Controls.Add(Me.scrlDir)
        Me.Controls.Add(Me.numVital)
        Me.Controls.Add(Me.cmbFrame)
        Me.Controls.Add(Me.cmbBuffType)
        Me.Controls.Add(Me.cmbStat)
        Me.Controls.Add(Me.cmbCase)
        Me.Controls.Add(Me.chkElementBased)
        Me.Controls.Add(Me.chkClassBasic)
        Me.Controls.Add(Me.chkCastWalking)
        Me.Controls.Add(Me.scrlDuration)
        Me.Controls.Add(Me.scrlInterval)
        Me.Controls.Add(Me.scrlRange)
        Me.Controls.Add(Me.scrlNext)
        Me.Controls.Add(Me.scrlUses)
        Me.Controls.Add(Me.scrlMaxMob)
        Me.Controls.Add(Me.chkAOE)
        Me.Controls.Add(Me.scrlAOE)
        Me.Controls.Add(Me.scrlAnimCast)
        Me.Controls.Add(Me.scrlAnim)
        Me.Controls.Add(Me.scrlStun)
        Me.Controls.Add(Me.cmbProjectil)
        Me.Controls.Add(Me.numEffectChance)
        Me.Controls.Add(Me.chkMaster)
        Me.Controls.Add(Me.cmbMaster)
        Me.Controls.Add(Me.cmbMasterCard)
        Me.Controls.Add(Me.cmbAchievement)
        Me.Controls.Add(Me.cmbSpellLink)
        Me.Controls.Add(Me.cmbFrameCast)
        Me.Controls.Add(Me.numChanceValue)
        Me.Controls.Add(Me.cmbChanceType)
        Me.Controls.Add(Me.numMasterAP)
        Me.Controls.Add(Me.cmbMasterStar)
        Me.Controls.Add(Me.cmbDamageCount)
        Me.Controls.Add(Me.numProjectilCost)
        Me.Controls.Add(Me.numStopDuration)
        Me.Controls.Add(Me.chkCutGrass)
        Me.Controls.Add(Me.chkDirBased)
        Me.Controls.Add(Me.chkCanUseWithTools)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmSpell"
        Me.Text = "frmEditor_Spell"
        CType(Me.picSprite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHPCost, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numVital, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEffectChance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numChanceValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMasterAP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numProjectilCost, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStopDuration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents txtESName As TextBox
    Friend WithEvents txtDesc As TextBox
    Friend WithEvents picSprite As PictureBox
    Friend WithEvents scrlIcon As HScrollBar
    Friend WithEvents cmbType As ComboBox
    Friend WithEvents scrlMP As HScrollBar
    Friend WithEvents numHPCost As NumericUpDown
    Friend WithEvents scrlLevel As HScrollBar
    Friend WithEvents scrlAccess As HScrollBar
    Friend WithEvents cmbClass As ComboBox
    Friend WithEvents scrlCast As HScrollBar
    Friend WithEvents scrlCool As HScrollBar
    Friend WithEvents scrlMap As HScrollBar
    Friend WithEvents scrlX As HScrollBar
    Friend WithEvents scrlY As HScrollBar
    Friend WithEvents scrlDir As HScrollBar
    Friend WithEvents numVital As NumericUpDown
    Friend WithEvents cmbFrame As ComboBox
    Friend WithEvents cmbBuffType As ComboBox
    Friend WithEvents cmbStat As ComboBox
    Friend WithEvents cmbCase As ComboBox
    Friend WithEvents chkElementBased As CheckBox
    Friend WithEvents chkClassBasic As CheckBox
    Friend WithEvents chkCastWalking As CheckBox
    Friend WithEvents scrlDuration As HScrollBar
    Friend WithEvents scrlInterval As HScrollBar
    Friend WithEvents scrlRange As HScrollBar
    Friend WithEvents scrlNext As HScrollBar
    Friend WithEvents scrlUses As HScrollBar
    Friend WithEvents scrlMaxMob As HScrollBar
    Friend WithEvents chkAOE As CheckBox
    Friend WithEvents scrlAOE As HScrollBar
    Friend WithEvents scrlAnimCast As HScrollBar
    Friend WithEvents scrlAnim As HScrollBar
    Friend WithEvents scrlStun As HScrollBar
    Friend WithEvents cmbProjectil As ComboBox
    Friend WithEvents numEffectChance As NumericUpDown
    Friend WithEvents chkMaster As CheckBox
    Friend WithEvents cmbMaster As ComboBox
    Friend WithEvents cmbMasterCard As ComboBox
    Friend WithEvents cmbAchievement As ComboBox
    Friend WithEvents cmbSpellLink As ComboBox
    Friend WithEvents cmbFrameCast As ComboBox
    Friend WithEvents numChanceValue As NumericUpDown
    Friend WithEvents cmbChanceType As ComboBox
    Friend WithEvents numMasterAP As NumericUpDown
    Friend WithEvents cmbMasterStar As ComboBox
    Friend WithEvents cmbDamageCount As ComboBox
    Friend WithEvents numProjectilCost As NumericUpDown
    Friend WithEvents numStopDuration As NumericUpDown
    Friend WithEvents chkCutGrass As CheckBox
    Friend WithEvents chkDirBased As CheckBox
    Friend WithEvents chkCanUseWithTools As CheckBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
End Class

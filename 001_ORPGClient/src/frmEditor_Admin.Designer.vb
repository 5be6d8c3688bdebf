<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmEditor_Admin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditor_Admin))
        Me.cmdGUI = New System.Windows.Forms.Button()
        Me.cmdLanguage = New System.Windows.Forms.Button()
        Me.cmdQuestTalk = New System.Windows.Forms.Button()
        Me.cmdMapAnimation = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btnRespawn = New System.Windows.Forms.Button()
        Me.btnMapReport = New System.Windows.Forms.Button()
        Me.btnLevelUp = New System.Windows.Forms.Button()
        Me.btnSpawnItem = New System.Windows.Forms.Button()
        Me.scrlSpawnItem = New System.Windows.Forms.HScrollBar()
        Me.lblItemSpawn = New System.Windows.Forms.Label()
        Me.btnAdminWarpTo = New System.Windows.Forms.Button()
        Me.txtAdminMap = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtAdminName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnEvent = New System.Windows.Forms.Button()
        Me.cmdCondition = New System.Windows.Forms.Button()
        Me.cmdMapTopo = New System.Windows.Forms.Button()
        Me.cmdCrafting = New System.Windows.Forms.Button()
        Me.btnCards = New System.Windows.Forms.Button()
        Me.btnMoral = New System.Windows.Forms.Button()
        Me.btnProjectilEditor = New System.Windows.Forms.Button()
        Me.cmdQuests = New System.Windows.Forms.Button()
        Me.btnAnimationEditor = New System.Windows.Forms.Button()
        Me.btnShopEditor = New System.Windows.Forms.Button()
        Me.btnSpellEditor = New System.Windows.Forms.Button()
        Me.btnNPCEditor = New System.Windows.Forms.Button()
        Me.btnResourceEditor = New System.Windows.Forms.Button()
        Me.btnItemEditor = New System.Windows.Forms.Button()
        Me.btnMapEditor = New System.Windows.Forms.Button()
        Me.btnAdminWarpMe2 = New System.Windows.Forms.Button()
        Me.btnAdminWarp2Me = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnRestartUI = New System.Windows.Forms.Button()
        Me.btnMod = New System.Windows.Forms.Button()
        Me.btnAdminTime = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtAdminPos = New System.Windows.Forms.TextBox()
        Me.btnAdminWarpMap = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnAdminEarthquake = New System.Windows.Forms.Button()
        Me.btnAdminMute = New System.Windows.Forms.Button()
        Me.btnAdminKill = New System.Windows.Forms.Button()
        Me.btnAdminHeal = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnShop = New System.Windows.Forms.Button()
        Me.cmbShop = New System.Windows.Forms.ComboBox()
        Me.numAmount = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnOpenEditor = New System.Windows.Forms.Button()
        Me.cmbEditorList = New System.Windows.Forms.ComboBox()
        Me.btnContentGuide = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnSaveLangQuest = New System.Windows.Forms.Button()
        Me.btnWorld = New System.Windows.Forms.Button()
        Me.btnFontEditor = New System.Windows.Forms.Button()
        Me.btnPuzzle = New System.Windows.Forms.Button()
        Me.btnLight = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnWarp = New System.Windows.Forms.Button()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.btnRefreshMap = New System.Windows.Forms.Button()
        Me.txtFindMap = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.chkNewTexture = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnReloadTexture = New System.Windows.Forms.Button()
        Me.cmbTextureType = New System.Windows.Forms.ComboBox()
        Me.tmrUI = New System.Windows.Forms.Timer(Me.components)
        Me.cmsLines = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmEditLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.numAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.cmsLines.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdGUI
        '
        Me.cmdGUI.Location = New System.Drawing.Point(123, 312)
        Me.cmdGUI.Name = "cmdGUI"
        Me.cmdGUI.Size = New System.Drawing.Size(116, 40)
        Me.cmdGUI.TabIndex = 47
        Me.cmdGUI.Text = "UI Designer"
        Me.cmdGUI.UseVisualStyleBackColor = True
        '
        'cmdLanguage
        '
        Me.cmdLanguage.Location = New System.Drawing.Point(240, 312)
        Me.cmdLanguage.Name = "cmdLanguage"
        Me.cmdLanguage.Size = New System.Drawing.Size(116, 40)
        Me.cmdLanguage.TabIndex = 45
        Me.cmdLanguage.Text = "Language"
        Me.cmdLanguage.UseVisualStyleBackColor = True
        '
        'cmdQuestTalk
        '
        Me.cmdQuestTalk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdQuestTalk.Location = New System.Drawing.Point(123, 353)
        Me.cmdQuestTalk.Name = "cmdQuestTalk"
        Me.cmdQuestTalk.Size = New System.Drawing.Size(116, 40)
        Me.cmdQuestTalk.TabIndex = 44
        Me.cmdQuestTalk.Text = "Quest Bubbles"
        Me.cmdQuestTalk.UseVisualStyleBackColor = True
        '
        'cmdMapAnimation
        '
        Me.cmdMapAnimation.Location = New System.Drawing.Point(6, 312)
        Me.cmdMapAnimation.Name = "cmdMapAnimation"
        Me.cmdMapAnimation.Size = New System.Drawing.Size(116, 40)
        Me.cmdMapAnimation.TabIndex = 43
        Me.cmdMapAnimation.Text = "Map Animations"
        Me.cmdMapAnimation.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(6, 353)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(116, 40)
        Me.Button5.TabIndex = 40
        Me.Button5.Text = "Frames"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'btnRespawn
        '
        Me.btnRespawn.Location = New System.Drawing.Point(5, 198)
        Me.btnRespawn.Name = "btnRespawn"
        Me.btnRespawn.Size = New System.Drawing.Size(116, 40)
        Me.btnRespawn.TabIndex = 34
        Me.btnRespawn.Text = "Respawn"
        Me.btnRespawn.UseVisualStyleBackColor = True
        '
        'btnMapReport
        '
        Me.btnMapReport.Location = New System.Drawing.Point(5, 244)
        Me.btnMapReport.Name = "btnMapReport"
        Me.btnMapReport.Size = New System.Drawing.Size(115, 39)
        Me.btnMapReport.TabIndex = 33
        Me.btnMapReport.Text = "Map Report"
        Me.btnMapReport.UseVisualStyleBackColor = True
        '
        'btnLevelUp
        '
        Me.btnLevelUp.Location = New System.Drawing.Point(5, 377)
        Me.btnLevelUp.Name = "btnLevelUp"
        Me.btnLevelUp.Size = New System.Drawing.Size(116, 40)
        Me.btnLevelUp.TabIndex = 30
        Me.btnLevelUp.Text = "Level Up"
        Me.btnLevelUp.UseVisualStyleBackColor = True
        '
        'btnSpawnItem
        '
        Me.btnSpawnItem.Location = New System.Drawing.Point(5, 332)
        Me.btnSpawnItem.Name = "btnSpawnItem"
        Me.btnSpawnItem.Size = New System.Drawing.Size(115, 39)
        Me.btnSpawnItem.TabIndex = 29
        Me.btnSpawnItem.Text = "Spawn Item"
        Me.btnSpawnItem.UseVisualStyleBackColor = True
        '
        'scrlSpawnItem
        '
        Me.scrlSpawnItem.LargeChange = 1
        Me.scrlSpawnItem.Location = New System.Drawing.Point(5, 309)
        Me.scrlSpawnItem.Maximum = 255
        Me.scrlSpawnItem.Minimum = 1
        Me.scrlSpawnItem.Name = "scrlSpawnItem"
        Me.scrlSpawnItem.Size = New System.Drawing.Size(235, 20)
        Me.scrlSpawnItem.TabIndex = 27
        Me.scrlSpawnItem.Value = 1
        '
        'lblItemSpawn
        '
        Me.lblItemSpawn.AutoSize = True
        Me.lblItemSpawn.Location = New System.Drawing.Point(3, 294)
        Me.lblItemSpawn.Name = "lblItemSpawn"
        Me.lblItemSpawn.Size = New System.Drawing.Size(95, 13)
        Me.lblItemSpawn.TabIndex = 25
        Me.lblItemSpawn.Text = "Spawn Item: None"
        '
        'btnAdminWarpTo
        '
        Me.btnAdminWarpTo.Location = New System.Drawing.Point(5, 153)
        Me.btnAdminWarpTo.Name = "btnAdminWarpTo"
        Me.btnAdminWarpTo.Size = New System.Drawing.Size(97, 40)
        Me.btnAdminWarpTo.TabIndex = 15
        Me.btnAdminWarpTo.Text = "Warp To"
        Me.btnAdminWarpTo.UseVisualStyleBackColor = True
        '
        'txtAdminMap
        '
        Me.txtAdminMap.Location = New System.Drawing.Point(6, 130)
        Me.txtAdminMap.Name = "txtAdminMap"
        Me.txtAdminMap.Size = New System.Drawing.Size(95, 20)
        Me.txtAdminMap.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Map"
        '
        'txtAdminName
        '
        Me.txtAdminName.Location = New System.Drawing.Point(5, 47)
        Me.txtAdminName.Name = "txtAdminName"
        Me.txtAdminName.Size = New System.Drawing.Size(116, 20)
        Me.txtAdminName.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Name"
        '
        'btnEvent
        '
        Me.btnEvent.Location = New System.Drawing.Point(6, 203)
        Me.btnEvent.Name = "btnEvent"
        Me.btnEvent.Size = New System.Drawing.Size(116, 41)
        Me.btnEvent.TabIndex = 49
        Me.btnEvent.Text = "Code Events"
        Me.btnEvent.UseVisualStyleBackColor = True
        '
        'cmdCondition
        '
        Me.cmdCondition.Location = New System.Drawing.Point(123, 203)
        Me.cmdCondition.Name = "cmdCondition"
        Me.cmdCondition.Size = New System.Drawing.Size(116, 41)
        Me.cmdCondition.TabIndex = 48
        Me.cmdCondition.Text = "Condition"
        Me.cmdCondition.UseVisualStyleBackColor = True
        '
        'cmdMapTopo
        '
        Me.cmdMapTopo.Location = New System.Drawing.Point(240, 245)
        Me.cmdMapTopo.Name = "cmdMapTopo"
        Me.cmdMapTopo.Size = New System.Drawing.Size(116, 41)
        Me.cmdMapTopo.TabIndex = 46
        Me.cmdMapTopo.Text = "Map Drill"
        Me.cmdMapTopo.UseVisualStyleBackColor = True
        '
        'cmdCrafting
        '
        Me.cmdCrafting.Location = New System.Drawing.Point(123, 245)
        Me.cmdCrafting.Name = "cmdCrafting"
        Me.cmdCrafting.Size = New System.Drawing.Size(116, 41)
        Me.cmdCrafting.TabIndex = 42
        Me.cmdCrafting.Text = "Item Crafting"
        Me.cmdCrafting.UseVisualStyleBackColor = True
        '
        'btnCards
        '
        Me.btnCards.Location = New System.Drawing.Point(240, 203)
        Me.btnCards.Name = "btnCards"
        Me.btnCards.Size = New System.Drawing.Size(116, 41)
        Me.btnCards.TabIndex = 41
        Me.btnCards.Text = "Monster Cards"
        Me.btnCards.UseVisualStyleBackColor = True
        '
        'btnMoral
        '
        Me.btnMoral.Location = New System.Drawing.Point(123, 77)
        Me.btnMoral.Name = "btnMoral"
        Me.btnMoral.Size = New System.Drawing.Size(116, 41)
        Me.btnMoral.TabIndex = 39
        Me.btnMoral.Text = "Map Moral"
        Me.btnMoral.UseVisualStyleBackColor = True
        '
        'btnProjectilEditor
        '
        Me.btnProjectilEditor.Location = New System.Drawing.Point(240, 161)
        Me.btnProjectilEditor.Name = "btnProjectilEditor"
        Me.btnProjectilEditor.Size = New System.Drawing.Size(116, 41)
        Me.btnProjectilEditor.TabIndex = 38
        Me.btnProjectilEditor.Text = "Projectil"
        Me.btnProjectilEditor.UseVisualStyleBackColor = True
        '
        'cmdQuests
        '
        Me.cmdQuests.Location = New System.Drawing.Point(123, 35)
        Me.cmdQuests.Name = "cmdQuests"
        Me.cmdQuests.Size = New System.Drawing.Size(116, 41)
        Me.cmdQuests.TabIndex = 37
        Me.cmdQuests.Text = "Quest"
        Me.cmdQuests.UseVisualStyleBackColor = True
        '
        'btnAnimationEditor
        '
        Me.btnAnimationEditor.Location = New System.Drawing.Point(240, 119)
        Me.btnAnimationEditor.Name = "btnAnimationEditor"
        Me.btnAnimationEditor.Size = New System.Drawing.Size(116, 41)
        Me.btnAnimationEditor.TabIndex = 24
        Me.btnAnimationEditor.Text = "Effect Designer"
        Me.btnAnimationEditor.UseVisualStyleBackColor = True
        '
        'btnShopEditor
        '
        Me.btnShopEditor.Location = New System.Drawing.Point(123, 119)
        Me.btnShopEditor.Name = "btnShopEditor"
        Me.btnShopEditor.Size = New System.Drawing.Size(116, 41)
        Me.btnShopEditor.TabIndex = 23
        Me.btnShopEditor.Text = "Shop"
        Me.btnShopEditor.UseVisualStyleBackColor = True
        '
        'btnSpellEditor
        '
        Me.btnSpellEditor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSpellEditor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpellEditor.Location = New System.Drawing.Point(6, 161)
        Me.btnSpellEditor.Name = "btnSpellEditor"
        Me.btnSpellEditor.Size = New System.Drawing.Size(116, 41)
        Me.btnSpellEditor.TabIndex = 22
        Me.btnSpellEditor.Text = "Spell"
        Me.btnSpellEditor.UseVisualStyleBackColor = True
        '
        'btnNPCEditor
        '
        Me.btnNPCEditor.Location = New System.Drawing.Point(6, 119)
        Me.btnNPCEditor.Name = "btnNPCEditor"
        Me.btnNPCEditor.Size = New System.Drawing.Size(116, 41)
        Me.btnNPCEditor.TabIndex = 21
        Me.btnNPCEditor.Text = "NPC"
        Me.btnNPCEditor.UseVisualStyleBackColor = True
        '
        'btnResourceEditor
        '
        Me.btnResourceEditor.Location = New System.Drawing.Point(123, 161)
        Me.btnResourceEditor.Name = "btnResourceEditor"
        Me.btnResourceEditor.Size = New System.Drawing.Size(116, 41)
        Me.btnResourceEditor.TabIndex = 20
        Me.btnResourceEditor.Text = "Map Resources"
        Me.btnResourceEditor.UseVisualStyleBackColor = True
        '
        'btnItemEditor
        '
        Me.btnItemEditor.BackColor = System.Drawing.Color.Transparent
        Me.btnItemEditor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnItemEditor.Location = New System.Drawing.Point(6, 35)
        Me.btnItemEditor.Name = "btnItemEditor"
        Me.btnItemEditor.Size = New System.Drawing.Size(116, 41)
        Me.btnItemEditor.TabIndex = 19
        Me.btnItemEditor.Text = "Item"
        Me.btnItemEditor.UseVisualStyleBackColor = False
        '
        'btnMapEditor
        '
        Me.btnMapEditor.Location = New System.Drawing.Point(6, 77)
        Me.btnMapEditor.Name = "btnMapEditor"
        Me.btnMapEditor.Size = New System.Drawing.Size(116, 41)
        Me.btnMapEditor.TabIndex = 18
        Me.btnMapEditor.Text = "Map"
        Me.btnMapEditor.UseVisualStyleBackColor = True
        '
        'btnAdminWarpMe2
        '
        Me.btnAdminWarpMe2.Location = New System.Drawing.Point(202, 153)
        Me.btnAdminWarpMe2.Name = "btnAdminWarpMe2"
        Me.btnAdminWarpMe2.Size = New System.Drawing.Size(97, 40)
        Me.btnAdminWarpMe2.TabIndex = 8
        Me.btnAdminWarpMe2.Text = "WarpMe2"
        Me.btnAdminWarpMe2.UseVisualStyleBackColor = True
        '
        'btnAdminWarp2Me
        '
        Me.btnAdminWarp2Me.Location = New System.Drawing.Point(103, 153)
        Me.btnAdminWarp2Me.Name = "btnAdminWarp2Me"
        Me.btnAdminWarp2Me.Size = New System.Drawing.Size(97, 40)
        Me.btnAdminWarp2Me.TabIndex = 7
        Me.btnAdminWarp2Me.Text = "Warp2Me"
        Me.btnAdminWarp2Me.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(474, 493)
        Me.TabControl1.TabIndex = 20
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnRestartUI)
        Me.TabPage1.Controls.Add(Me.btnMod)
        Me.TabPage1.Controls.Add(Me.btnAdminTime)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.txtAdminPos)
        Me.TabPage1.Controls.Add(Me.btnAdminWarpMap)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.btnAdminEarthquake)
        Me.TabPage1.Controls.Add(Me.btnAdminMute)
        Me.TabPage1.Controls.Add(Me.btnAdminKill)
        Me.TabPage1.Controls.Add(Me.btnAdminHeal)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.btnShop)
        Me.TabPage1.Controls.Add(Me.cmbShop)
        Me.TabPage1.Controls.Add(Me.numAmount)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txtAdminName)
        Me.TabPage1.Controls.Add(Me.btnSpawnItem)
        Me.TabPage1.Controls.Add(Me.btnMapReport)
        Me.TabPage1.Controls.Add(Me.btnRespawn)
        Me.TabPage1.Controls.Add(Me.btnLevelUp)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtAdminMap)
        Me.TabPage1.Controls.Add(Me.btnAdminWarp2Me)
        Me.TabPage1.Controls.Add(Me.btnAdminWarpMe2)
        Me.TabPage1.Controls.Add(Me.scrlSpawnItem)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.lblItemSpawn)
        Me.TabPage1.Controls.Add(Me.btnAdminWarpTo)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(466, 467)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "User"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnRestartUI
        '
        Me.btnRestartUI.Location = New System.Drawing.Point(330, 244)
        Me.btnRestartUI.Name = "btnRestartUI"
        Me.btnRestartUI.Size = New System.Drawing.Size(97, 40)
        Me.btnRestartUI.TabIndex = 74
        Me.btnRestartUI.Text = "Restart UI"
        Me.btnRestartUI.UseVisualStyleBackColor = True
        '
        'btnMod
        '
        Me.btnMod.Location = New System.Drawing.Point(326, 69)
        Me.btnMod.Name = "btnMod"
        Me.btnMod.Size = New System.Drawing.Size(98, 40)
        Me.btnMod.TabIndex = 73
        Me.btnMod.Text = "Mod"
        Me.btnMod.UseVisualStyleBackColor = True
        '
        'btnAdminTime
        '
        Me.btnAdminTime.Location = New System.Drawing.Point(330, 198)
        Me.btnAdminTime.Name = "btnAdminTime"
        Me.btnAdminTime.Size = New System.Drawing.Size(97, 40)
        Me.btnAdminTime.TabIndex = 72
        Me.btnAdminTime.Text = "Alt-Time"
        Me.btnAdminTime.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(101, 114)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(25, 13)
        Me.Label10.TabIndex = 71
        Me.Label10.Text = "Pos"
        '
        'txtAdminPos
        '
        Me.txtAdminPos.Location = New System.Drawing.Point(104, 130)
        Me.txtAdminPos.Name = "txtAdminPos"
        Me.txtAdminPos.Size = New System.Drawing.Size(95, 20)
        Me.txtAdminPos.TabIndex = 69
        '
        'btnAdminWarpMap
        '
        Me.btnAdminWarpMap.Enabled = False
        Me.btnAdminWarpMap.Location = New System.Drawing.Point(301, 153)
        Me.btnAdminWarpMap.Name = "btnAdminWarpMap"
        Me.btnAdminWarpMap.Size = New System.Drawing.Size(97, 40)
        Me.btnAdminWarpMap.TabIndex = 70
        Me.btnAdminWarpMap.Text = "Warp Map"
        Me.btnAdminWarpMap.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(323, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(35, 13)
        Me.Label9.TabIndex = 68
        Me.Label9.Text = "Name"
        '
        'btnAdminEarthquake
        '
        Me.btnAdminEarthquake.Location = New System.Drawing.Point(223, 27)
        Me.btnAdminEarthquake.Name = "btnAdminEarthquake"
        Me.btnAdminEarthquake.Size = New System.Drawing.Size(97, 40)
        Me.btnAdminEarthquake.TabIndex = 67
        Me.btnAdminEarthquake.Text = "Earthquake"
        Me.btnAdminEarthquake.UseVisualStyleBackColor = True
        '
        'btnAdminMute
        '
        Me.btnAdminMute.Location = New System.Drawing.Point(125, 27)
        Me.btnAdminMute.Name = "btnAdminMute"
        Me.btnAdminMute.Size = New System.Drawing.Size(96, 40)
        Me.btnAdminMute.TabIndex = 66
        Me.btnAdminMute.Text = "Mute"
        Me.btnAdminMute.UseVisualStyleBackColor = True
        '
        'btnAdminKill
        '
        Me.btnAdminKill.Location = New System.Drawing.Point(223, 69)
        Me.btnAdminKill.Name = "btnAdminKill"
        Me.btnAdminKill.Size = New System.Drawing.Size(97, 40)
        Me.btnAdminKill.TabIndex = 65
        Me.btnAdminKill.Text = "Kill"
        Me.btnAdminKill.UseVisualStyleBackColor = True
        '
        'btnAdminHeal
        '
        Me.btnAdminHeal.Location = New System.Drawing.Point(125, 69)
        Me.btnAdminHeal.Name = "btnAdminHeal"
        Me.btnAdminHeal.Size = New System.Drawing.Size(96, 40)
        Me.btnAdminHeal.TabIndex = 64
        Me.btnAdminHeal.Text = "Heal"
        Me.btnAdminHeal.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(122, 201)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 13)
        Me.Label1.TabIndex = 63
        Me.Label1.Text = "Shop"
        '
        'btnShop
        '
        Me.btnShop.Location = New System.Drawing.Point(124, 244)
        Me.btnShop.Name = "btnShop"
        Me.btnShop.Size = New System.Drawing.Size(200, 39)
        Me.btnShop.TabIndex = 62
        Me.btnShop.Text = "Open Shop"
        Me.btnShop.UseVisualStyleBackColor = True
        '
        'cmbShop
        '
        Me.cmbShop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShop.FormattingEnabled = True
        Me.cmbShop.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbShop.Location = New System.Drawing.Point(125, 217)
        Me.cmbShop.Name = "cmbShop"
        Me.cmbShop.Size = New System.Drawing.Size(199, 21)
        Me.cmbShop.TabIndex = 61
        '
        'numAmount
        '
        Me.numAmount.Location = New System.Drawing.Point(243, 309)
        Me.numAmount.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numAmount.Name = "numAmount"
        Me.numAmount.Size = New System.Drawing.Size(115, 20)
        Me.numAmount.TabIndex = 35
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(3, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(130, 22)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "ADMIN PANEL"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage2.Controls.Add(Me.btnOpenEditor)
        Me.TabPage2.Controls.Add(Me.cmbEditorList)
        Me.TabPage2.Controls.Add(Me.btnContentGuide)
        Me.TabPage2.Controls.Add(Me.btnHelp)
        Me.TabPage2.Controls.Add(Me.btnSaveLangQuest)
        Me.TabPage2.Controls.Add(Me.btnWorld)
        Me.TabPage2.Controls.Add(Me.btnFontEditor)
        Me.TabPage2.Controls.Add(Me.btnPuzzle)
        Me.TabPage2.Controls.Add(Me.btnLight)
        Me.TabPage2.Controls.Add(Me.cmdQuestTalk)
        Me.TabPage2.Controls.Add(Me.cmdLanguage)
        Me.TabPage2.Controls.Add(Me.Button5)
        Me.TabPage2.Controls.Add(Me.cmdGUI)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.btnEvent)
        Me.TabPage2.Controls.Add(Me.btnProjectilEditor)
        Me.TabPage2.Controls.Add(Me.cmdMapAnimation)
        Me.TabPage2.Controls.Add(Me.btnItemEditor)
        Me.TabPage2.Controls.Add(Me.cmdCondition)
        Me.TabPage2.Controls.Add(Me.btnMapEditor)
        Me.TabPage2.Controls.Add(Me.btnNPCEditor)
        Me.TabPage2.Controls.Add(Me.btnCards)
        Me.TabPage2.Controls.Add(Me.cmdCrafting)
        Me.TabPage2.Controls.Add(Me.cmdMapTopo)
        Me.TabPage2.Controls.Add(Me.btnShopEditor)
        Me.TabPage2.Controls.Add(Me.btnResourceEditor)
        Me.TabPage2.Controls.Add(Me.btnSpellEditor)
        Me.TabPage2.Controls.Add(Me.btnMoral)
        Me.TabPage2.Controls.Add(Me.cmdQuests)
        Me.TabPage2.Controls.Add(Me.btnAnimationEditor)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(466, 467)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Editors"
        '
        'btnOpenEditor
        '
        Me.btnOpenEditor.Location = New System.Drawing.Point(252, 35)
        Me.btnOpenEditor.Name = "btnOpenEditor"
        Me.btnOpenEditor.Size = New System.Drawing.Size(208, 41)
        Me.btnOpenEditor.TabIndex = 63
        Me.btnOpenEditor.Text = "Abrir Editor"
        Me.btnOpenEditor.UseVisualStyleBackColor = True
        '
        'cmbEditorList
        '
        Me.cmbEditorList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEditorList.FormattingEnabled = True
        Me.cmbEditorList.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbEditorList.Location = New System.Drawing.Point(252, 10)
        Me.cmbEditorList.Name = "cmbEditorList"
        Me.cmbEditorList.Size = New System.Drawing.Size(208, 21)
        Me.cmbEditorList.TabIndex = 62
        '
        'btnContentGuide
        '
        Me.btnContentGuide.Location = New System.Drawing.Point(357, 353)
        Me.btnContentGuide.Name = "btnContentGuide"
        Me.btnContentGuide.Size = New System.Drawing.Size(91, 40)
        Me.btnContentGuide.TabIndex = 57
        Me.btnContentGuide.Text = "Content Guide"
        Me.btnContentGuide.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(357, 312)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(91, 40)
        Me.btnHelp.TabIndex = 56
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnSaveLangQuest
        '
        Me.btnSaveLangQuest.Location = New System.Drawing.Point(240, 394)
        Me.btnSaveLangQuest.Name = "btnSaveLangQuest"
        Me.btnSaveLangQuest.Size = New System.Drawing.Size(116, 40)
        Me.btnSaveLangQuest.TabIndex = 55
        Me.btnSaveLangQuest.Text = "Save LangQuest"
        Me.btnSaveLangQuest.UseVisualStyleBackColor = True
        '
        'btnWorld
        '
        Me.btnWorld.Location = New System.Drawing.Point(123, 394)
        Me.btnWorld.Name = "btnWorld"
        Me.btnWorld.Size = New System.Drawing.Size(116, 40)
        Me.btnWorld.TabIndex = 54
        Me.btnWorld.Text = "World"
        Me.btnWorld.UseVisualStyleBackColor = True
        '
        'btnFontEditor
        '
        Me.btnFontEditor.Location = New System.Drawing.Point(6, 394)
        Me.btnFontEditor.Name = "btnFontEditor"
        Me.btnFontEditor.Size = New System.Drawing.Size(116, 40)
        Me.btnFontEditor.TabIndex = 53
        Me.btnFontEditor.Text = "Font"
        Me.btnFontEditor.UseVisualStyleBackColor = True
        '
        'btnPuzzle
        '
        Me.btnPuzzle.Location = New System.Drawing.Point(6, 245)
        Me.btnPuzzle.Name = "btnPuzzle"
        Me.btnPuzzle.Size = New System.Drawing.Size(116, 41)
        Me.btnPuzzle.TabIndex = 52
        Me.btnPuzzle.Text = "Puzzles"
        Me.btnPuzzle.UseVisualStyleBackColor = True
        '
        'btnLight
        '
        Me.btnLight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLight.Location = New System.Drawing.Point(240, 353)
        Me.btnLight.Name = "btnLight"
        Me.btnLight.Size = New System.Drawing.Size(116, 40)
        Me.btnLight.TabIndex = 51
        Me.btnLight.Text = "Light and Effects"
        Me.btnLight.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 285)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(154, 22)
        Me.Label7.TabIndex = 50
        Me.Label7.Text = "OFFLINE EDITORS"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(6, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(150, 22)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "ONLINE EDITORS"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnWarp)
        Me.TabPage3.Controls.Add(Me.lstIndex)
        Me.TabPage3.Controls.Add(Me.btnRefreshMap)
        Me.TabPage3.Controls.Add(Me.txtFindMap)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(466, 467)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "System"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnWarp
        '
        Me.btnWarp.Location = New System.Drawing.Point(320, 13)
        Me.btnWarp.Name = "btnWarp"
        Me.btnWarp.Size = New System.Drawing.Size(58, 20)
        Me.btnWarp.TabIndex = 7
        Me.btnWarp.Text = "Warp"
        Me.btnWarp.UseVisualStyleBackColor = True
        '
        'lstIndex
        '
        Me.lstIndex.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.ItemHeight = 17
        Me.lstIndex.Items.AddRange(New Object() {"0001 Konji"})
        Me.lstIndex.Location = New System.Drawing.Point(4, 39)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(438, 344)
        Me.lstIndex.TabIndex = 6
        '
        'btnRefreshMap
        '
        Me.btnRefreshMap.Location = New System.Drawing.Point(384, 13)
        Me.btnRefreshMap.Name = "btnRefreshMap"
        Me.btnRefreshMap.Size = New System.Drawing.Size(58, 20)
        Me.btnRefreshMap.TabIndex = 5
        Me.btnRefreshMap.Text = "Update"
        Me.btnRefreshMap.UseVisualStyleBackColor = True
        '
        'txtFindMap
        '
        Me.txtFindMap.Location = New System.Drawing.Point(3, 13)
        Me.txtFindMap.Name = "txtFindMap"
        Me.txtFindMap.Size = New System.Drawing.Size(311, 20)
        Me.txtFindMap.TabIndex = 3
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.chkNewTexture)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.btnReloadTexture)
        Me.TabPage4.Controls.Add(Me.cmbTextureType)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(466, 467)
        Me.TabPage4.TabIndex = 4
        Me.TabPage4.Text = "Texturas"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'chkNewTexture
        '
        Me.chkNewTexture.AutoSize = True
        Me.chkNewTexture.Location = New System.Drawing.Point(127, 62)
        Me.chkNewTexture.Name = "chkNewTexture"
        Me.chkNewTexture.Size = New System.Drawing.Size(93, 17)
        Me.chkNewTexture.TabIndex = 67
        Me.chkNewTexture.Text = "New Texture?"
        Me.chkNewTexture.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(11, 12)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 13)
        Me.Label11.TabIndex = 66
        Me.Label11.Text = "Texturas"
        '
        'btnReloadTexture
        '
        Me.btnReloadTexture.Location = New System.Drawing.Point(13, 55)
        Me.btnReloadTexture.Name = "btnReloadTexture"
        Me.btnReloadTexture.Size = New System.Drawing.Size(109, 28)
        Me.btnReloadTexture.TabIndex = 65
        Me.btnReloadTexture.Text = "Load"
        Me.btnReloadTexture.UseVisualStyleBackColor = True
        '
        'cmbTextureType
        '
        Me.cmbTextureType.AutoCompleteCustomSource.AddRange(New String() {"None"})
        Me.cmbTextureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTextureType.FormattingEnabled = True
        Me.cmbTextureType.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbTextureType.Location = New System.Drawing.Point(14, 28)
        Me.cmbTextureType.Name = "cmbTextureType"
        Me.cmbTextureType.Size = New System.Drawing.Size(199, 21)
        Me.cmbTextureType.TabIndex = 64
        '
        'tmrUI
        '
        Me.tmrUI.Enabled = True
        '
        'cmsLines
        '
        Me.cmsLines.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmEditLine})
        Me.cmsLines.Name = "ContextMenuStrip1"
        Me.cmsLines.Size = New System.Drawing.Size(103, 26)
        '
        'tsmEditLine
        '
        Me.tsmEditLine.Name = "tsmEditLine"
        Me.tsmEditLine.Size = New System.Drawing.Size(102, 22)
        Me.tsmEditLine.Text = "Warp"
        '
        'frmEditor_Admin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 501)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmEditor_Admin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "DarkStory Online"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.numAmount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.cmsLines.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnEvent As Button
    Friend WithEvents cmdCondition As Button
    Friend WithEvents cmdGUI As Button
    Friend WithEvents cmdMapTopo As Button
    Friend WithEvents cmdLanguage As Button
    Friend WithEvents cmdQuestTalk As Button
    Friend WithEvents cmdMapAnimation As Button
    Friend WithEvents cmdCrafting As Button
    Friend WithEvents btnCards As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents btnMoral As Button
    Friend WithEvents btnProjectilEditor As Button
    Friend WithEvents cmdQuests As Button
    Friend WithEvents btnRespawn As Button
    Friend WithEvents btnMapReport As Button
    Friend WithEvents btnLevelUp As Button
    Friend WithEvents btnSpawnItem As Button
    Friend WithEvents scrlSpawnItem As HScrollBar
    Friend WithEvents lblItemSpawn As Label
    Friend WithEvents btnAnimationEditor As Button
    Friend WithEvents btnShopEditor As Button
    Friend WithEvents btnSpellEditor As Button
    Friend WithEvents btnNPCEditor As Button
    Friend WithEvents btnResourceEditor As Button
    Friend WithEvents btnItemEditor As Button
    Friend WithEvents btnMapEditor As Button
    Friend WithEvents btnAdminWarpTo As Button
    Friend WithEvents txtAdminMap As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents btnAdminWarpMe2 As Button
    Friend WithEvents btnAdminWarp2Me As Button
    Friend WithEvents txtAdminName As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents tmrUI As Timer
    Friend WithEvents Label8 As Label
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents txtFindMap As TextBox
    Friend WithEvents btnRefreshMap As Button
    Friend WithEvents cmsLines As ContextMenuStrip
    Friend WithEvents tsmEditLine As ToolStripMenuItem
    Friend WithEvents btnLight As Button
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents btnPuzzle As Button
    Friend WithEvents numAmount As NumericUpDown
    Friend WithEvents cmbShop As ComboBox
    Friend WithEvents btnShop As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents btnWarp As Button
    Friend WithEvents btnFontEditor As Button
    Friend WithEvents btnWorld As Button
    Friend WithEvents btnSaveLangQuest As Button
    Friend WithEvents btnAdminMute As Button
    Friend WithEvents btnAdminKill As Button
    Friend WithEvents btnAdminHeal As Button
    Friend WithEvents btnAdminEarthquake As Button
    Friend WithEvents txtAdminPos As TextBox
    Friend WithEvents btnAdminWarpMap As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents btnAdminTime As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents btnReloadTexture As Button
    Friend WithEvents cmbTextureType As ComboBox
    Friend WithEvents chkNewTexture As CheckBox
    Friend WithEvents btnMod As Button
    Friend WithEvents btnRestartUI As Button
    Friend WithEvents btnHelp As Button
    Friend WithEvents btnContentGuide As Button
    Friend WithEvents btnOpenEditor As Button
    Friend WithEvents cmbEditorList As ComboBox
End Class

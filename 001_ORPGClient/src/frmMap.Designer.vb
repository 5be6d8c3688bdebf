<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMap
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMap))
        Me.btnProperties = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnClearAttribute = New System.Windows.Forms.Button()
        Me.pnlAttributes = New System.Windows.Forms.Panel()
        Me.fraAttribute = New System.Windows.Forms.GroupBox()
        Me.txtAttributes2 = New System.Windows.Forms.TextBox()
        Me.cmbAttributes2 = New System.Windows.Forms.ComboBox()
        Me.txtAttributes = New System.Windows.Forms.TextBox()
        Me.picAtributes = New System.Windows.Forms.PictureBox()
        Me.cmbAttributes = New System.Windows.Forms.ComboBox()
        Me.numAttributes = New System.Windows.Forms.NumericUpDown()
        Me.btnSaveAttribute = New System.Windows.Forms.Button()
        Me.scrlAttributes = New System.Windows.Forms.HScrollBar()
        Me.lblAttributes = New System.Windows.Forms.Label()
        Me.fraTopoDrill = New System.Windows.Forms.GroupBox()
        Me.cmdTopoDrill = New System.Windows.Forms.Button()
        Me.scrlTopoDrill = New System.Windows.Forms.HScrollBar()
        Me.lblTopoDrill = New System.Windows.Forms.Label()
        Me.btnToggleUI = New System.Windows.Forms.Button()
        Me.picMapScreen = New System.Windows.Forms.PictureBox()
        Me.tmrMap = New System.Windows.Forms.Timer(Me.components)
        Me.btnGrid = New System.Windows.Forms.Button()
        Me.tabLayers = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.optColor = New System.Windows.Forms.RadioButton()
        Me.optWater = New System.Windows.Forms.RadioButton()
        Me.optTopo = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.optPvPFree = New System.Windows.Forms.RadioButton()
        Me.optOX = New System.Windows.Forms.RadioButton()
        Me.optDialogue = New System.Windows.Forms.RadioButton()
        Me.optRestriction = New System.Windows.Forms.RadioButton()
        Me.optObject = New System.Windows.Forms.RadioButton()
        Me.optSound = New System.Windows.Forms.RadioButton()
        Me.optLight = New System.Windows.Forms.RadioButton()
        Me.optEnvinroment = New System.Windows.Forms.RadioButton()
        Me.optSlide = New System.Windows.Forms.RadioButton()
        Me.optTrap = New System.Windows.Forms.RadioButton()
        Me.optHeal = New System.Windows.Forms.RadioButton()
        Me.optBank = New System.Windows.Forms.RadioButton()
        Me.optShop = New System.Windows.Forms.RadioButton()
        Me.optNPCSpawn = New System.Windows.Forms.RadioButton()
        Me.optCondition = New System.Windows.Forms.RadioButton()
        Me.optResource = New System.Windows.Forms.RadioButton()
        Me.optKeyOpen = New System.Windows.Forms.RadioButton()
        Me.optKey = New System.Windows.Forms.RadioButton()
        Me.optNPCAvoid = New System.Windows.Forms.RadioButton()
        Me.optItem = New System.Windows.Forms.RadioButton()
        Me.optWarp = New System.Windows.Forms.RadioButton()
        Me.optBlocked = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnEyeDroper = New System.Windows.Forms.Button()
        Me.rdbNpcSprite = New System.Windows.Forms.RadioButton()
        Me.pnlAttributes.SuspendLayout()
        Me.fraAttribute.SuspendLayout()
        CType(Me.picAtributes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAttributes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraTopoDrill.SuspendLayout()
        CType(Me.picMapScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabLayers.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnProperties
        '
        Me.btnProperties.Image = My.Resources.Resources.tools
        Me.btnProperties.Location = New System.Drawing.Point(318, 12)
        Me.btnProperties.Name = "btnProperties"
        Me.btnProperties.Size = New System.Drawing.Size(48, 48)
        Me.btnProperties.TabIndex = 5
        Me.btnProperties.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Image = My.Resources.Resources.diskette
        Me.btnSave.Location = New System.Drawing.Point(218, 12)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(48, 48)
        Me.btnSave.TabIndex = 6
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = My.Resources.Resources.cancel2
        Me.btnCancel.Location = New System.Drawing.Point(268, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(48, 48)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnClearAttribute
        '
        Me.btnClearAttribute.Image = My.Resources.Resources.clean
        Me.btnClearAttribute.Location = New System.Drawing.Point(518, 12)
        Me.btnClearAttribute.Name = "btnClearAttribute"
        Me.btnClearAttribute.Size = New System.Drawing.Size(48, 48)
        Me.btnClearAttribute.TabIndex = 14
        Me.btnClearAttribute.UseVisualStyleBackColor = True
        '
        'pnlAttributes
        '
        Me.pnlAttributes.Controls.Add(Me.fraAttribute)
        Me.pnlAttributes.Controls.Add(Me.fraTopoDrill)
        Me.pnlAttributes.Location = New System.Drawing.Point(633, 12)
        Me.pnlAttributes.Name = "pnlAttributes"
        Me.pnlAttributes.Size = New System.Drawing.Size(299, 463)
        Me.pnlAttributes.TabIndex = 12
        Me.pnlAttributes.Visible = False
        '
        'fraAttribute
        '
        Me.fraAttribute.Controls.Add(Me.txtAttributes2)
        Me.fraAttribute.Controls.Add(Me.cmbAttributes2)
        Me.fraAttribute.Controls.Add(Me.txtAttributes)
        Me.fraAttribute.Controls.Add(Me.picAtributes)
        Me.fraAttribute.Controls.Add(Me.cmbAttributes)
        Me.fraAttribute.Controls.Add(Me.numAttributes)
        Me.fraAttribute.Controls.Add(Me.btnSaveAttribute)
        Me.fraAttribute.Controls.Add(Me.scrlAttributes)
        Me.fraAttribute.Controls.Add(Me.lblAttributes)
        Me.fraAttribute.Location = New System.Drawing.Point(3, 3)
        Me.fraAttribute.Name = "fraAttribute"
        Me.fraAttribute.Size = New System.Drawing.Size(292, 209)
        Me.fraAttribute.TabIndex = 73
        Me.fraAttribute.TabStop = False
        Me.fraAttribute.Text = "Unknow"
        '
        'txtAttributes2
        '
        Me.txtAttributes2.Location = New System.Drawing.Point(9, 150)
        Me.txtAttributes2.Name = "txtAttributes2"
        Me.txtAttributes2.Size = New System.Drawing.Size(172, 20)
        Me.txtAttributes2.TabIndex = 75
        '
        'cmbAttributes2
        '
        Me.cmbAttributes2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAttributes2.FormattingEnabled = True
        Me.cmbAttributes2.Items.AddRange(New Object() {"Non-Block", "Block"})
        Me.cmbAttributes2.Location = New System.Drawing.Point(9, 42)
        Me.cmbAttributes2.Name = "cmbAttributes2"
        Me.cmbAttributes2.Size = New System.Drawing.Size(172, 21)
        Me.cmbAttributes2.TabIndex = 74
        '
        'txtAttributes
        '
        Me.txtAttributes.Location = New System.Drawing.Point(9, 127)
        Me.txtAttributes.Name = "txtAttributes"
        Me.txtAttributes.Size = New System.Drawing.Size(172, 20)
        Me.txtAttributes.TabIndex = 73
        '
        'picAtributes
        '
        Me.picAtributes.BackColor = System.Drawing.Color.Black
        Me.picAtributes.Location = New System.Drawing.Point(188, 18)
        Me.picAtributes.Name = "picAtributes"
        Me.picAtributes.Size = New System.Drawing.Size(96, 96)
        Me.picAtributes.TabIndex = 71
        Me.picAtributes.TabStop = False
        '
        'cmbAttributes
        '
        Me.cmbAttributes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAttributes.FormattingEnabled = True
        Me.cmbAttributes.Items.AddRange(New Object() {"Non-Block", "Block"})
        Me.cmbAttributes.Location = New System.Drawing.Point(9, 18)
        Me.cmbAttributes.Name = "cmbAttributes"
        Me.cmbAttributes.Size = New System.Drawing.Size(172, 21)
        Me.cmbAttributes.TabIndex = 72
        '
        'numAttributes
        '
        Me.numAttributes.Location = New System.Drawing.Point(9, 103)
        Me.numAttributes.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numAttributes.Name = "numAttributes"
        Me.numAttributes.Size = New System.Drawing.Size(172, 20)
        Me.numAttributes.TabIndex = 71
        '
        'btnSaveAttribute
        '
        Me.btnSaveAttribute.Location = New System.Drawing.Point(9, 174)
        Me.btnSaveAttribute.Name = "btnSaveAttribute"
        Me.btnSaveAttribute.Size = New System.Drawing.Size(172, 28)
        Me.btnSaveAttribute.TabIndex = 6
        Me.btnSaveAttribute.Text = "Accept"
        Me.btnSaveAttribute.UseVisualStyleBackColor = True
        '
        'scrlAttributes
        '
        Me.scrlAttributes.Location = New System.Drawing.Point(9, 82)
        Me.scrlAttributes.Name = "scrlAttributes"
        Me.scrlAttributes.Size = New System.Drawing.Size(172, 18)
        Me.scrlAttributes.TabIndex = 3
        '
        'lblAttributes
        '
        Me.lblAttributes.AutoSize = True
        Me.lblAttributes.Location = New System.Drawing.Point(6, 65)
        Me.lblAttributes.Name = "lblAttributes"
        Me.lblAttributes.Size = New System.Drawing.Size(47, 13)
        Me.lblAttributes.TabIndex = 0
        Me.lblAttributes.Text = "Unknow"
        '
        'fraTopoDrill
        '
        Me.fraTopoDrill.Controls.Add(Me.cmdTopoDrill)
        Me.fraTopoDrill.Controls.Add(Me.scrlTopoDrill)
        Me.fraTopoDrill.Controls.Add(Me.lblTopoDrill)
        Me.fraTopoDrill.Location = New System.Drawing.Point(3, 211)
        Me.fraTopoDrill.Name = "fraTopoDrill"
        Me.fraTopoDrill.Size = New System.Drawing.Size(191, 77)
        Me.fraTopoDrill.TabIndex = 17
        Me.fraTopoDrill.TabStop = False
        Me.fraTopoDrill.Text = "Topo Drill"
        '
        'cmdTopoDrill
        '
        Me.cmdTopoDrill.Location = New System.Drawing.Point(9, 46)
        Me.cmdTopoDrill.Name = "cmdTopoDrill"
        Me.cmdTopoDrill.Size = New System.Drawing.Size(173, 28)
        Me.cmdTopoDrill.TabIndex = 42
        Me.cmdTopoDrill.Text = "Accept"
        Me.cmdTopoDrill.UseVisualStyleBackColor = True
        '
        'scrlTopoDrill
        '
        Me.scrlTopoDrill.Location = New System.Drawing.Point(9, 26)
        Me.scrlTopoDrill.Name = "scrlTopoDrill"
        Me.scrlTopoDrill.Size = New System.Drawing.Size(173, 17)
        Me.scrlTopoDrill.TabIndex = 41
        '
        'lblTopoDrill
        '
        Me.lblTopoDrill.AutoSize = True
        Me.lblTopoDrill.Location = New System.Drawing.Point(6, 13)
        Me.lblTopoDrill.Name = "lblTopoDrill"
        Me.lblTopoDrill.Size = New System.Drawing.Size(69, 13)
        Me.lblTopoDrill.TabIndex = 40
        Me.lblTopoDrill.Text = "comboSlot: 0"
        '
        'btnToggleUI
        '
        Me.btnToggleUI.Image = My.Resources.Resources.png
        Me.btnToggleUI.Location = New System.Drawing.Point(368, 12)
        Me.btnToggleUI.Name = "btnToggleUI"
        Me.btnToggleUI.Size = New System.Drawing.Size(48, 48)
        Me.btnToggleUI.TabIndex = 20
        Me.btnToggleUI.UseVisualStyleBackColor = True
        '
        'picMapScreen
        '
        Me.picMapScreen.BackColor = System.Drawing.Color.Black
        Me.picMapScreen.Location = New System.Drawing.Point(219, 67)
        Me.picMapScreen.Name = "picMapScreen"
        Me.picMapScreen.Size = New System.Drawing.Size(408, 408)
        Me.picMapScreen.TabIndex = 21
        Me.picMapScreen.TabStop = False
        '
        'tmrMap
        '
        Me.tmrMap.Enabled = True
        '
        'btnGrid
        '
        Me.btnGrid.Image = My.Resources.Resources.hash
        Me.btnGrid.Location = New System.Drawing.Point(418, 12)
        Me.btnGrid.Name = "btnGrid"
        Me.btnGrid.Size = New System.Drawing.Size(48, 48)
        Me.btnGrid.TabIndex = 22
        Me.btnGrid.UseVisualStyleBackColor = True
        '
        'tabLayers
        '
        Me.tabLayers.Controls.Add(Me.TabPage1)
        Me.tabLayers.Controls.Add(Me.TabPage2)
        Me.tabLayers.Controls.Add(Me.TabPage3)
        Me.tabLayers.Location = New System.Drawing.Point(12, 12)
        Me.tabLayers.Name = "tabLayers"
        Me.tabLayers.SelectedIndex = 0
        Me.tabLayers.Size = New System.Drawing.Size(199, 463)
        Me.tabLayers.TabIndex = 23
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.optColor)
        Me.TabPage1.Controls.Add(Me.optWater)
        Me.TabPage1.Controls.Add(Me.optTopo)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(191, 437)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Layer"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'optColor
        '
        Me.optColor.AutoSize = True
        Me.optColor.Location = New System.Drawing.Point(6, 44)
        Me.optColor.Name = "optColor"
        Me.optColor.Size = New System.Drawing.Size(49, 17)
        Me.optColor.TabIndex = 4
        Me.optColor.Text = "Color"
        Me.optColor.UseVisualStyleBackColor = True
        '
        'optWater
        '
        Me.optWater.AutoSize = True
        Me.optWater.Checked = True
        Me.optWater.Location = New System.Drawing.Point(6, 8)
        Me.optWater.Name = "optWater"
        Me.optWater.Size = New System.Drawing.Size(54, 17)
        Me.optWater.TabIndex = 3
        Me.optWater.TabStop = True
        Me.optWater.Text = "Water"
        Me.optWater.UseVisualStyleBackColor = True
        '
        'optTopo
        '
        Me.optTopo.AutoSize = True
        Me.optTopo.Location = New System.Drawing.Point(6, 25)
        Me.optTopo.Name = "optTopo"
        Me.optTopo.Size = New System.Drawing.Size(50, 17)
        Me.optTopo.TabIndex = 2
        Me.optTopo.Text = "Topo"
        Me.optTopo.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.rdbNpcSprite)
        Me.TabPage2.Controls.Add(Me.optPvPFree)
        Me.TabPage2.Controls.Add(Me.optOX)
        Me.TabPage2.Controls.Add(Me.optDialogue)
        Me.TabPage2.Controls.Add(Me.optRestriction)
        Me.TabPage2.Controls.Add(Me.optObject)
        Me.TabPage2.Controls.Add(Me.optSound)
        Me.TabPage2.Controls.Add(Me.optLight)
        Me.TabPage2.Controls.Add(Me.optEnvinroment)
        Me.TabPage2.Controls.Add(Me.optSlide)
        Me.TabPage2.Controls.Add(Me.optTrap)
        Me.TabPage2.Controls.Add(Me.optHeal)
        Me.TabPage2.Controls.Add(Me.optBank)
        Me.TabPage2.Controls.Add(Me.optShop)
        Me.TabPage2.Controls.Add(Me.optNPCSpawn)
        Me.TabPage2.Controls.Add(Me.optCondition)
        Me.TabPage2.Controls.Add(Me.optResource)
        Me.TabPage2.Controls.Add(Me.optKeyOpen)
        Me.TabPage2.Controls.Add(Me.optKey)
        Me.TabPage2.Controls.Add(Me.optNPCAvoid)
        Me.TabPage2.Controls.Add(Me.optItem)
        Me.TabPage2.Controls.Add(Me.optWarp)
        Me.TabPage2.Controls.Add(Me.optBlocked)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(191, 437)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Atributos"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'optPvPFree
        '
        Me.optPvPFree.AutoSize = True
        Me.optPvPFree.Location = New System.Drawing.Point(6, 369)
        Me.optPvPFree.Name = "optPvPFree"
        Me.optPvPFree.Size = New System.Drawing.Size(70, 17)
        Me.optPvPFree.TabIndex = 56
        Me.optPvPFree.Text = "PVP Free"
        Me.optPvPFree.UseVisualStyleBackColor = True
        '
        'optOX
        '
        Me.optOX.AutoSize = True
        Me.optOX.Location = New System.Drawing.Point(6, 351)
        Me.optOX.Name = "optOX"
        Me.optOX.Size = New System.Drawing.Size(40, 17)
        Me.optOX.TabIndex = 55
        Me.optOX.Text = "OX"
        Me.optOX.UseVisualStyleBackColor = True
        '
        'optDialogue
        '
        Me.optDialogue.AutoSize = True
        Me.optDialogue.Location = New System.Drawing.Point(6, 333)
        Me.optDialogue.Name = "optDialogue"
        Me.optDialogue.Size = New System.Drawing.Size(67, 17)
        Me.optDialogue.TabIndex = 54
        Me.optDialogue.Text = "Dialogue"
        Me.optDialogue.UseVisualStyleBackColor = True
        '
        'optRestriction
        '
        Me.optRestriction.AutoSize = True
        Me.optRestriction.Location = New System.Drawing.Point(6, 316)
        Me.optRestriction.Name = "optRestriction"
        Me.optRestriction.Size = New System.Drawing.Size(98, 17)
        Me.optRestriction.TabIndex = 53
        Me.optRestriction.Text = "Class restriction"
        Me.optRestriction.UseVisualStyleBackColor = True
        '
        'optObject
        '
        Me.optObject.AutoSize = True
        Me.optObject.Location = New System.Drawing.Point(6, 299)
        Me.optObject.Name = "optObject"
        Me.optObject.Size = New System.Drawing.Size(56, 17)
        Me.optObject.TabIndex = 52
        Me.optObject.Text = "Object"
        Me.optObject.UseVisualStyleBackColor = True
        '
        'optSound
        '
        Me.optSound.AutoSize = True
        Me.optSound.Location = New System.Drawing.Point(6, 283)
        Me.optSound.Name = "optSound"
        Me.optSound.Size = New System.Drawing.Size(56, 17)
        Me.optSound.TabIndex = 51
        Me.optSound.Text = "Sound"
        Me.optSound.UseVisualStyleBackColor = True
        '
        'optLight
        '
        Me.optLight.AutoSize = True
        Me.optLight.Location = New System.Drawing.Point(6, 266)
        Me.optLight.Name = "optLight"
        Me.optLight.Size = New System.Drawing.Size(48, 17)
        Me.optLight.TabIndex = 50
        Me.optLight.Text = "Light"
        Me.optLight.UseVisualStyleBackColor = True
        '
        'optEnvinroment
        '
        Me.optEnvinroment.AutoSize = True
        Me.optEnvinroment.Location = New System.Drawing.Point(6, 250)
        Me.optEnvinroment.Name = "optEnvinroment"
        Me.optEnvinroment.Size = New System.Drawing.Size(84, 17)
        Me.optEnvinroment.TabIndex = 49
        Me.optEnvinroment.Text = "Envinroment"
        Me.optEnvinroment.UseVisualStyleBackColor = True
        '
        'optSlide
        '
        Me.optSlide.AutoSize = True
        Me.optSlide.Location = New System.Drawing.Point(6, 232)
        Me.optSlide.Name = "optSlide"
        Me.optSlide.Size = New System.Drawing.Size(48, 17)
        Me.optSlide.TabIndex = 48
        Me.optSlide.Text = "Slide"
        Me.optSlide.UseVisualStyleBackColor = True
        '
        'optTrap
        '
        Me.optTrap.AutoSize = True
        Me.optTrap.Location = New System.Drawing.Point(6, 216)
        Me.optTrap.Name = "optTrap"
        Me.optTrap.Size = New System.Drawing.Size(47, 17)
        Me.optTrap.TabIndex = 47
        Me.optTrap.Text = "Trap"
        Me.optTrap.UseVisualStyleBackColor = True
        '
        'optHeal
        '
        Me.optHeal.AutoSize = True
        Me.optHeal.Location = New System.Drawing.Point(6, 200)
        Me.optHeal.Name = "optHeal"
        Me.optHeal.Size = New System.Drawing.Size(47, 17)
        Me.optHeal.TabIndex = 46
        Me.optHeal.Text = "Heal"
        Me.optHeal.UseVisualStyleBackColor = True
        '
        'optBank
        '
        Me.optBank.AutoSize = True
        Me.optBank.Location = New System.Drawing.Point(6, 184)
        Me.optBank.Name = "optBank"
        Me.optBank.Size = New System.Drawing.Size(50, 17)
        Me.optBank.TabIndex = 45
        Me.optBank.Text = "Bank"
        Me.optBank.UseVisualStyleBackColor = True
        '
        'optShop
        '
        Me.optShop.AutoSize = True
        Me.optShop.Location = New System.Drawing.Point(6, 166)
        Me.optShop.Name = "optShop"
        Me.optShop.Size = New System.Drawing.Size(50, 17)
        Me.optShop.TabIndex = 44
        Me.optShop.Text = "Shop"
        Me.optShop.UseVisualStyleBackColor = True
        '
        'optNPCSpawn
        '
        Me.optNPCSpawn.AutoSize = True
        Me.optNPCSpawn.Location = New System.Drawing.Point(6, 149)
        Me.optNPCSpawn.Name = "optNPCSpawn"
        Me.optNPCSpawn.Size = New System.Drawing.Size(83, 17)
        Me.optNPCSpawn.TabIndex = 43
        Me.optNPCSpawn.Text = "NPC Spawn"
        Me.optNPCSpawn.UseVisualStyleBackColor = True
        '
        'optCondition
        '
        Me.optCondition.AutoSize = True
        Me.optCondition.Location = New System.Drawing.Point(6, 132)
        Me.optCondition.Name = "optCondition"
        Me.optCondition.Size = New System.Drawing.Size(69, 17)
        Me.optCondition.TabIndex = 42
        Me.optCondition.Text = "Condition"
        Me.optCondition.UseVisualStyleBackColor = True
        '
        'optResource
        '
        Me.optResource.AutoSize = True
        Me.optResource.Location = New System.Drawing.Point(6, 114)
        Me.optResource.Name = "optResource"
        Me.optResource.Size = New System.Drawing.Size(71, 17)
        Me.optResource.TabIndex = 41
        Me.optResource.Text = "Resource"
        Me.optResource.UseVisualStyleBackColor = True
        '
        'optKeyOpen
        '
        Me.optKeyOpen.AutoSize = True
        Me.optKeyOpen.Enabled = False
        Me.optKeyOpen.Location = New System.Drawing.Point(6, 99)
        Me.optKeyOpen.Name = "optKeyOpen"
        Me.optKeyOpen.Size = New System.Drawing.Size(72, 17)
        Me.optKeyOpen.TabIndex = 40
        Me.optKeyOpen.Text = "Key Open"
        Me.optKeyOpen.UseVisualStyleBackColor = True
        '
        'optKey
        '
        Me.optKey.AutoSize = True
        Me.optKey.Location = New System.Drawing.Point(6, 81)
        Me.optKey.Name = "optKey"
        Me.optKey.Size = New System.Drawing.Size(43, 17)
        Me.optKey.TabIndex = 39
        Me.optKey.Text = "Key"
        Me.optKey.UseVisualStyleBackColor = True
        '
        'optNPCAvoid
        '
        Me.optNPCAvoid.AutoSize = True
        Me.optNPCAvoid.Location = New System.Drawing.Point(6, 63)
        Me.optNPCAvoid.Name = "optNPCAvoid"
        Me.optNPCAvoid.Size = New System.Drawing.Size(77, 17)
        Me.optNPCAvoid.TabIndex = 38
        Me.optNPCAvoid.Text = "NPC Avoid"
        Me.optNPCAvoid.UseVisualStyleBackColor = True
        '
        'optItem
        '
        Me.optItem.AutoSize = True
        Me.optItem.Location = New System.Drawing.Point(6, 44)
        Me.optItem.Name = "optItem"
        Me.optItem.Size = New System.Drawing.Size(45, 17)
        Me.optItem.TabIndex = 37
        Me.optItem.Text = "Item"
        Me.optItem.UseVisualStyleBackColor = True
        '
        'optWarp
        '
        Me.optWarp.AutoSize = True
        Me.optWarp.Location = New System.Drawing.Point(6, 25)
        Me.optWarp.Name = "optWarp"
        Me.optWarp.Size = New System.Drawing.Size(51, 17)
        Me.optWarp.TabIndex = 36
        Me.optWarp.Text = "Warp"
        Me.optWarp.UseVisualStyleBackColor = True
        '
        'optBlocked
        '
        Me.optBlocked.AutoSize = True
        Me.optBlocked.Checked = True
        Me.optBlocked.Location = New System.Drawing.Point(6, 8)
        Me.optBlocked.Name = "optBlocked"
        Me.optBlocked.Size = New System.Drawing.Size(64, 17)
        Me.optBlocked.TabIndex = 35
        Me.optBlocked.TabStop = True
        Me.optBlocked.Text = "Blocked"
        Me.optBlocked.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(191, 437)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Block"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Direction blocks"
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.paint
        Me.Button1.Location = New System.Drawing.Point(468, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 48)
        Me.Button1.TabIndex = 24
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnEyeDroper
        '
        Me.btnEyeDroper.Image = CType(resources.GetObject("btnEyeDroper.Image"), System.Drawing.Image)
        Me.btnEyeDroper.Location = New System.Drawing.Point(568, 12)
        Me.btnEyeDroper.Name = "btnEyeDroper"
        Me.btnEyeDroper.Size = New System.Drawing.Size(48, 48)
        Me.btnEyeDroper.TabIndex = 72
        Me.btnEyeDroper.UseVisualStyleBackColor = True
        '
        'rdbNpcSprite
        '
        Me.rdbNpcSprite.AutoSize = True
        Me.rdbNpcSprite.Location = New System.Drawing.Point(6, 392)
        Me.rdbNpcSprite.Name = "rdbNpcSprite"
        Me.rdbNpcSprite.Size = New System.Drawing.Size(75, 17)
        Me.rdbNpcSprite.TabIndex = 57
        Me.rdbNpcSprite.Text = "Npc Sprite"
        Me.rdbNpcSprite.UseVisualStyleBackColor = True
        '
        'frmMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(944, 485)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnEyeDroper)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnClearAttribute)
        Me.Controls.Add(Me.tabLayers)
        Me.Controls.Add(Me.btnGrid)
        Me.Controls.Add(Me.picMapScreen)
        Me.Controls.Add(Me.btnToggleUI)
        Me.Controls.Add(Me.pnlAttributes)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnProperties)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMap"
        Me.Text = "Map Editor"
        Me.pnlAttributes.ResumeLayout(False)
        Me.fraAttribute.ResumeLayout(False)
        Me.fraAttribute.PerformLayout()
        CType(Me.picAtributes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAttributes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraTopoDrill.ResumeLayout(False)
        Me.fraTopoDrill.PerformLayout()
        CType(Me.picMapScreen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLayers.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnProperties As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnClearAttribute As System.Windows.Forms.Button
    Friend WithEvents pnlAttributes As System.Windows.Forms.Panel
    Friend WithEvents fraTopoDrill As System.Windows.Forms.GroupBox
    Friend WithEvents cmdTopoDrill As System.Windows.Forms.Button
    Friend WithEvents scrlTopoDrill As System.Windows.Forms.HScrollBar
    Friend WithEvents lblTopoDrill As System.Windows.Forms.Label
    Friend WithEvents btnToggleUI As System.Windows.Forms.Button
    Friend WithEvents picMapScreen As System.Windows.Forms.PictureBox
    Friend WithEvents tmrMap As System.Windows.Forms.Timer
    Friend WithEvents btnGrid As System.Windows.Forms.Button
    Friend WithEvents tabLayers As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents optSound As System.Windows.Forms.RadioButton
    Friend WithEvents optLight As System.Windows.Forms.RadioButton
    Friend WithEvents optEnvinroment As System.Windows.Forms.RadioButton
    Friend WithEvents optSlide As System.Windows.Forms.RadioButton
    Friend WithEvents optTrap As System.Windows.Forms.RadioButton
    Friend WithEvents optHeal As System.Windows.Forms.RadioButton
    Friend WithEvents optBank As System.Windows.Forms.RadioButton
    Friend WithEvents optShop As System.Windows.Forms.RadioButton
    Friend WithEvents optNPCSpawn As System.Windows.Forms.RadioButton
    Friend WithEvents optCondition As System.Windows.Forms.RadioButton
    Friend WithEvents optResource As System.Windows.Forms.RadioButton
    Friend WithEvents optKeyOpen As System.Windows.Forms.RadioButton
    Friend WithEvents optKey As System.Windows.Forms.RadioButton
    Friend WithEvents optNPCAvoid As System.Windows.Forms.RadioButton
    Friend WithEvents optItem As System.Windows.Forms.RadioButton
    Friend WithEvents optWarp As System.Windows.Forms.RadioButton
    Friend WithEvents optBlocked As System.Windows.Forms.RadioButton
    Friend WithEvents optWater As System.Windows.Forms.RadioButton
    Friend WithEvents optTopo As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnEyeDroper As Button
    Friend WithEvents optObject As RadioButton
    Friend WithEvents picAtributes As PictureBox
    Friend WithEvents fraAttribute As GroupBox
    Friend WithEvents btnSaveAttribute As Button
    Friend WithEvents scrlAttributes As HScrollBar
    Friend WithEvents lblAttributes As Label
    Friend WithEvents txtAttributes As TextBox
    Friend WithEvents cmbAttributes As ComboBox
    Friend WithEvents numAttributes As NumericUpDown
    Friend WithEvents cmbAttributes2 As ComboBox
    Friend WithEvents txtAttributes2 As TextBox
    Friend WithEvents optColor As RadioButton
    Friend WithEvents optRestriction As RadioButton
    Friend WithEvents optDialogue As RadioButton
    Friend WithEvents optOX As RadioButton
    Friend WithEvents optPvPFree As RadioButton
    Friend WithEvents rdbNpcSprite As RadioButton
End Class

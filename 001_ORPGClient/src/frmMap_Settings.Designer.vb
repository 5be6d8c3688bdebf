<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMap_Settings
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
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbMapRegion = New System.Windows.Forms.ComboBox()
        Me.txtMaxY = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMaxX = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.fraBootSettings = New System.Windows.Forms.GroupBox()
        Me.txtBootMap = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBootY = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtBootX = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.fraMapLinks = New System.Windows.Forms.GroupBox()
        Me.txtDown = New System.Windows.Forms.TextBox()
        Me.txtLeft = New System.Windows.Forms.TextBox()
        Me.lblMap = New System.Windows.Forms.Label()
        Me.txtRight = New System.Windows.Forms.TextBox()
        Me.txtUp = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.fraMapSettings = New System.Windows.Forms.GroupBox()
        Me.btnDefaultMapSize = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtESName = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblMoral = New System.Windows.Forms.Label()
        Me.numInstances = New System.Windows.Forms.NumericUpDown()
        Me.cmbMoral = New System.Windows.Forms.ComboBox()
        Me.cmbDayNight = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtTileA = New System.Windows.Forms.TextBox()
        Me.txtTileB = New System.Windows.Forms.TextBox()
        Me.fraNpcs = New System.Windows.Forms.GroupBox()
        Me.cmdDelNPC = New System.Windows.Forms.Button()
        Me.ComboBox23 = New System.Windows.Forms.ComboBox()
        Me.cmdSaveNPC = New System.Windows.Forms.Button()
        Me.lstMapNpcs = New System.Windows.Forms.ListBox()
        Me.cmbMapNpcs = New System.Windows.Forms.ComboBox()
        Me.fraStyle = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtBackgroundColor = New System.Windows.Forms.TextBox()
        Me.numOffsetY = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.numOffsetX = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.numImage = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblNightAlpha = New System.Windows.Forms.Label()
        Me.scrlNightAlpha = New System.Windows.Forms.HScrollBar()
        Me.lblParallax = New System.Windows.Forms.Label()
        Me.scrlParallax = New System.Windows.Forms.HScrollBar()
        Me.cmbParallax = New System.Windows.Forms.ComboBox()
        Me.lblFogSpeed = New System.Windows.Forms.Label()
        Me.scrlFogSpeed = New System.Windows.Forms.HScrollBar()
        Me.scrlFogOpacity = New System.Windows.Forms.HScrollBar()
        Me.scrlFog = New System.Windows.Forms.HScrollBar()
        Me.lblFogOpacity = New System.Windows.Forms.Label()
        Me.lblFog = New System.Windows.Forms.Label()
        Me.cmbMapCondition = New System.Windows.Forms.ComboBox()
        Me.txtAmbience = New System.Windows.Forms.TextBox()
        Me.fraPuzzle = New System.Windows.Forms.GroupBox()
        Me.scrlPuzzle = New System.Windows.Forms.HScrollBar()
        Me.cmbPuzzle = New System.Windows.Forms.ComboBox()
        Me.fraDrillIndex = New System.Windows.Forms.GroupBox()
        Me.scrlDrillIndex = New System.Windows.Forms.HScrollBar()
        Me.cmbDrillIndex = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.chkPlayerStore = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.fraBootSettings.SuspendLayout()
        Me.fraMapLinks.SuspendLayout()
        Me.fraMapSettings.SuspendLayout()
        CType(Me.numInstances, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraNpcs.SuspendLayout()
        Me.fraStyle.SuspendLayout()
        CType(Me.numOffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPuzzle.SuspendLayout()
        Me.fraDrillIndex.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(12, 325)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(70, 23)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(91, 325)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbMapRegion)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 188)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(149, 43)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SFX"
        '
        'cmbMapRegion
        '
        Me.cmbMapRegion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMapRegion.FormattingEnabled = True
        Me.cmbMapRegion.Items.AddRange(New Object() {"No NPC"})
        Me.cmbMapRegion.Location = New System.Drawing.Point(5, 16)
        Me.cmbMapRegion.Name = "cmbMapRegion"
        Me.cmbMapRegion.Size = New System.Drawing.Size(138, 21)
        Me.cmbMapRegion.TabIndex = 48
        '
        'txtMaxY
        '
        Me.txtMaxY.Location = New System.Drawing.Point(77, 140)
        Me.txtMaxY.Name = "txtMaxY"
        Me.txtMaxY.Size = New System.Drawing.Size(68, 20)
        Me.txtMaxY.TabIndex = 3
        Me.txtMaxY.Text = "0"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(74, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Max Y:"
        '
        'txtMaxX
        '
        Me.txtMaxX.Location = New System.Drawing.Point(6, 140)
        Me.txtMaxX.Name = "txtMaxX"
        Me.txtMaxX.Size = New System.Drawing.Size(68, 20)
        Me.txtMaxX.TabIndex = 1
        Me.txtMaxX.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 124)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Max X:"
        '
        'fraBootSettings
        '
        Me.fraBootSettings.Controls.Add(Me.txtBootMap)
        Me.fraBootSettings.Controls.Add(Me.Label5)
        Me.fraBootSettings.Controls.Add(Me.txtBootY)
        Me.fraBootSettings.Controls.Add(Me.Label3)
        Me.fraBootSettings.Controls.Add(Me.txtBootX)
        Me.fraBootSettings.Controls.Add(Me.Label4)
        Me.fraBootSettings.Location = New System.Drawing.Point(12, 90)
        Me.fraBootSettings.Name = "fraBootSettings"
        Me.fraBootSettings.Size = New System.Drawing.Size(149, 98)
        Me.fraBootSettings.TabIndex = 5
        Me.fraBootSettings.TabStop = False
        Me.fraBootSettings.Text = "Boot Settings"
        '
        'txtBootMap
        '
        Me.txtBootMap.Location = New System.Drawing.Point(89, 13)
        Me.txtBootMap.Name = "txtBootMap"
        Me.txtBootMap.Size = New System.Drawing.Size(50, 20)
        Me.txtBootMap.TabIndex = 5
        Me.txtBootMap.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Boot Map:"
        '
        'txtBootY
        '
        Me.txtBootY.Location = New System.Drawing.Point(89, 72)
        Me.txtBootY.Name = "txtBootY"
        Me.txtBootY.Size = New System.Drawing.Size(50, 20)
        Me.txtBootY.TabIndex = 3
        Me.txtBootY.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Boot Y:"
        '
        'txtBootX
        '
        Me.txtBootX.Location = New System.Drawing.Point(89, 46)
        Me.txtBootX.Name = "txtBootX"
        Me.txtBootX.Size = New System.Drawing.Size(50, 20)
        Me.txtBootX.TabIndex = 1
        Me.txtBootX.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Boot X:"
        '
        'fraMapLinks
        '
        Me.fraMapLinks.Controls.Add(Me.txtDown)
        Me.fraMapLinks.Controls.Add(Me.txtLeft)
        Me.fraMapLinks.Controls.Add(Me.lblMap)
        Me.fraMapLinks.Controls.Add(Me.txtRight)
        Me.fraMapLinks.Controls.Add(Me.txtUp)
        Me.fraMapLinks.Location = New System.Drawing.Point(12, 6)
        Me.fraMapLinks.Name = "fraMapLinks"
        Me.fraMapLinks.Size = New System.Drawing.Size(149, 84)
        Me.fraMapLinks.TabIndex = 6
        Me.fraMapLinks.TabStop = False
        Me.fraMapLinks.Text = "Map Links"
        '
        'txtDown
        '
        Me.txtDown.Location = New System.Drawing.Point(43, 58)
        Me.txtDown.Name = "txtDown"
        Me.txtDown.Size = New System.Drawing.Size(50, 20)
        Me.txtDown.TabIndex = 6
        Me.txtDown.Text = "0"
        '
        'txtLeft
        '
        Me.txtLeft.Location = New System.Drawing.Point(6, 46)
        Me.txtLeft.Name = "txtLeft"
        Me.txtLeft.Size = New System.Drawing.Size(43, 20)
        Me.txtLeft.TabIndex = 5
        Me.txtLeft.Text = "0"
        '
        'lblMap
        '
        Me.lblMap.AutoSize = True
        Me.lblMap.Location = New System.Drawing.Point(6, 16)
        Me.lblMap.Name = "lblMap"
        Me.lblMap.Size = New System.Drawing.Size(77, 13)
        Me.lblMap.TabIndex = 4
        Me.lblMap.Text = "Current Map: 0"
        '
        'txtRight
        '
        Me.txtRight.Location = New System.Drawing.Point(93, 46)
        Me.txtRight.Name = "txtRight"
        Me.txtRight.Size = New System.Drawing.Size(50, 20)
        Me.txtRight.TabIndex = 3
        Me.txtRight.Text = "0"
        '
        'txtUp
        '
        Me.txtUp.Location = New System.Drawing.Point(43, 32)
        Me.txtUp.Name = "txtUp"
        Me.txtUp.Size = New System.Drawing.Size(50, 20)
        Me.txtUp.TabIndex = 1
        Me.txtUp.Text = "0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(6, 28)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(292, 20)
        Me.txtName.TabIndex = 8
        '
        'fraMapSettings
        '
        Me.fraMapSettings.Controls.Add(Me.btnDefaultMapSize)
        Me.fraMapSettings.Controls.Add(Me.Label16)
        Me.fraMapSettings.Controls.Add(Me.txtESName)
        Me.fraMapSettings.Controls.Add(Me.Label12)
        Me.fraMapSettings.Controls.Add(Me.Label8)
        Me.fraMapSettings.Controls.Add(Me.txtMaxY)
        Me.fraMapSettings.Controls.Add(Me.Label2)
        Me.fraMapSettings.Controls.Add(Me.lblMoral)
        Me.fraMapSettings.Controls.Add(Me.numInstances)
        Me.fraMapSettings.Controls.Add(Me.cmbMoral)
        Me.fraMapSettings.Controls.Add(Me.txtMaxX)
        Me.fraMapSettings.Controls.Add(Me.Label1)
        Me.fraMapSettings.Controls.Add(Me.Label6)
        Me.fraMapSettings.Controls.Add(Me.txtName)
        Me.fraMapSettings.Controls.Add(Me.cmbDayNight)
        Me.fraMapSettings.Location = New System.Drawing.Point(167, 6)
        Me.fraMapSettings.Name = "fraMapSettings"
        Me.fraMapSettings.Size = New System.Drawing.Size(304, 219)
        Me.fraMapSettings.TabIndex = 9
        Me.fraMapSettings.TabStop = False
        Me.fraMapSettings.Text = "Map Settings"
        '
        'btnDefaultMapSize
        '
        Me.btnDefaultMapSize.Location = New System.Drawing.Point(159, 127)
        Me.btnDefaultMapSize.Name = "btnDefaultMapSize"
        Me.btnDefaultMapSize.Size = New System.Drawing.Size(139, 33)
        Me.btnDefaultMapSize.TabIndex = 54
        Me.btnDefaultMapSize.Text = "Default Map Size"
        Me.btnDefaultMapSize.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 49)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(58, 13)
        Me.Label16.TabIndex = 52
        Me.Label16.Text = "(ES)Name:"
        '
        'txtESName
        '
        Me.txtESName.Location = New System.Drawing.Point(6, 64)
        Me.txtESName.Name = "txtESName"
        Me.txtESName.Size = New System.Drawing.Size(292, 20)
        Me.txtESName.TabIndex = 53
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 163)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 13)
        Me.Label12.TabIndex = 47
        Me.Label12.Text = "Time Preference:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(156, 163)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 13)
        Me.Label8.TabIndex = 51
        Me.Label8.Text = "Instance:"
        '
        'lblMoral
        '
        Me.lblMoral.AutoSize = True
        Me.lblMoral.Location = New System.Drawing.Point(3, 85)
        Me.lblMoral.Name = "lblMoral"
        Me.lblMoral.Size = New System.Drawing.Size(36, 13)
        Me.lblMoral.TabIndex = 38
        Me.lblMoral.Text = "Moral:"
        '
        'numInstances
        '
        Me.numInstances.Location = New System.Drawing.Point(159, 179)
        Me.numInstances.Name = "numInstances"
        Me.numInstances.Size = New System.Drawing.Size(139, 20)
        Me.numInstances.TabIndex = 45
        '
        'cmbMoral
        '
        Me.cmbMoral.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMoral.FormattingEnabled = True
        Me.cmbMoral.Items.AddRange(New Object() {"No NPC"})
        Me.cmbMoral.Location = New System.Drawing.Point(6, 100)
        Me.cmbMoral.Name = "cmbMoral"
        Me.cmbMoral.Size = New System.Drawing.Size(292, 21)
        Me.cmbMoral.TabIndex = 46
        '
        'cmbDayNight
        '
        Me.cmbDayNight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDayNight.FormattingEnabled = True
        Me.cmbDayNight.Items.AddRange(New Object() {"Normal", "Always Night", "Always Day"})
        Me.cmbDayNight.Location = New System.Drawing.Point(6, 178)
        Me.cmbDayNight.Name = "cmbDayNight"
        Me.cmbDayNight.Size = New System.Drawing.Size(139, 21)
        Me.cmbDayNight.TabIndex = 38
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(4, 273)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(37, 13)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "Tile B:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(5, 227)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(37, 13)
        Me.Label11.TabIndex = 47
        Me.Label11.Text = "Tile A:"
        '
        'txtTileA
        '
        Me.txtTileA.Location = New System.Drawing.Point(8, 243)
        Me.txtTileA.Name = "txtTileA"
        Me.txtTileA.Size = New System.Drawing.Size(134, 20)
        Me.txtTileA.TabIndex = 7
        Me.txtTileA.Text = "0"
        '
        'txtTileB
        '
        Me.txtTileB.Location = New System.Drawing.Point(7, 287)
        Me.txtTileB.Name = "txtTileB"
        Me.txtTileB.Size = New System.Drawing.Size(134, 20)
        Me.txtTileB.TabIndex = 8
        Me.txtTileB.Text = "0"
        '
        'fraNpcs
        '
        Me.fraNpcs.Controls.Add(Me.cmdDelNPC)
        Me.fraNpcs.Controls.Add(Me.ComboBox23)
        Me.fraNpcs.Controls.Add(Me.cmdSaveNPC)
        Me.fraNpcs.Controls.Add(Me.lstMapNpcs)
        Me.fraNpcs.Controls.Add(Me.cmbMapNpcs)
        Me.fraNpcs.Location = New System.Drawing.Point(167, 232)
        Me.fraNpcs.Name = "fraNpcs"
        Me.fraNpcs.Size = New System.Drawing.Size(304, 281)
        Me.fraNpcs.TabIndex = 10
        Me.fraNpcs.TabStop = False
        Me.fraNpcs.Text = "NPC Spawn"
        '
        'cmdDelNPC
        '
        Me.cmdDelNPC.Location = New System.Drawing.Point(154, 242)
        Me.cmdDelNPC.Name = "cmdDelNPC"
        Me.cmdDelNPC.Size = New System.Drawing.Size(144, 31)
        Me.cmdDelNPC.TabIndex = 46
        Me.cmdDelNPC.Text = "Delete"
        Me.cmdDelNPC.UseVisualStyleBackColor = True
        '
        'ComboBox23
        '
        Me.ComboBox23.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox23.FormattingEnabled = True
        Me.ComboBox23.Location = New System.Drawing.Point(341, 469)
        Me.ComboBox23.Name = "ComboBox23"
        Me.ComboBox23.Size = New System.Drawing.Size(133, 21)
        Me.ComboBox23.TabIndex = 68
        '
        'cmdSaveNPC
        '
        Me.cmdSaveNPC.Location = New System.Drawing.Point(6, 242)
        Me.cmdSaveNPC.Name = "cmdSaveNPC"
        Me.cmdSaveNPC.Size = New System.Drawing.Size(144, 31)
        Me.cmdSaveNPC.TabIndex = 12
        Me.cmdSaveNPC.Text = "Save"
        Me.cmdSaveNPC.UseVisualStyleBackColor = True
        '
        'lstMapNpcs
        '
        Me.lstMapNpcs.FormattingEnabled = True
        Me.lstMapNpcs.Location = New System.Drawing.Point(6, 50)
        Me.lstMapNpcs.Name = "lstMapNpcs"
        Me.lstMapNpcs.ScrollAlwaysVisible = True
        Me.lstMapNpcs.Size = New System.Drawing.Size(292, 186)
        Me.lstMapNpcs.TabIndex = 5
        '
        'cmbMapNpcs
        '
        Me.cmbMapNpcs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMapNpcs.FormattingEnabled = True
        Me.cmbMapNpcs.Items.AddRange(New Object() {"No NPC"})
        Me.cmbMapNpcs.Location = New System.Drawing.Point(6, 19)
        Me.cmbMapNpcs.Name = "cmbMapNpcs"
        Me.cmbMapNpcs.Size = New System.Drawing.Size(292, 21)
        Me.cmbMapNpcs.TabIndex = 45
        '
        'fraStyle
        '
        Me.fraStyle.Controls.Add(Me.Label15)
        Me.fraStyle.Controls.Add(Me.txtBackgroundColor)
        Me.fraStyle.Controls.Add(Me.Label10)
        Me.fraStyle.Controls.Add(Me.numOffsetY)
        Me.fraStyle.Controls.Add(Me.Label9)
        Me.fraStyle.Controls.Add(Me.numOffsetX)
        Me.fraStyle.Controls.Add(Me.Label13)
        Me.fraStyle.Controls.Add(Me.txtTileA)
        Me.fraStyle.Controls.Add(Me.Label11)
        Me.fraStyle.Controls.Add(Me.numImage)
        Me.fraStyle.Controls.Add(Me.txtTileB)
        Me.fraStyle.Controls.Add(Me.Label7)
        Me.fraStyle.Controls.Add(Me.lblNightAlpha)
        Me.fraStyle.Controls.Add(Me.scrlNightAlpha)
        Me.fraStyle.Controls.Add(Me.lblParallax)
        Me.fraStyle.Controls.Add(Me.scrlParallax)
        Me.fraStyle.Controls.Add(Me.cmbParallax)
        Me.fraStyle.Controls.Add(Me.lblFogSpeed)
        Me.fraStyle.Controls.Add(Me.scrlFogSpeed)
        Me.fraStyle.Controls.Add(Me.scrlFogOpacity)
        Me.fraStyle.Controls.Add(Me.scrlFog)
        Me.fraStyle.Controls.Add(Me.lblFogOpacity)
        Me.fraStyle.Controls.Add(Me.lblFog)
        Me.fraStyle.Location = New System.Drawing.Point(477, 6)
        Me.fraStyle.Name = "fraStyle"
        Me.fraStyle.Size = New System.Drawing.Size(149, 433)
        Me.fraStyle.TabIndex = 11
        Me.fraStyle.TabStop = False
        Me.fraStyle.Text = "Style"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(4, 389)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(95, 13)
        Me.Label15.TabIndex = 54
        Me.Label15.Text = "Background Color:"
        '
        'txtBackgroundColor
        '
        Me.txtBackgroundColor.Location = New System.Drawing.Point(7, 403)
        Me.txtBackgroundColor.Name = "txtBackgroundColor"
        Me.txtBackgroundColor.Size = New System.Drawing.Size(134, 20)
        Me.txtBackgroundColor.TabIndex = 53
        Me.txtBackgroundColor.Text = "0"
        '
        'numOffsetY
        '
        Me.numOffsetY.Location = New System.Drawing.Point(75, 365)
        Me.numOffsetY.Maximum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.numOffsetY.Minimum = New Decimal(New Integer() {1600, 0, 0, -2147483648})
        Me.numOffsetY.Name = "numOffsetY"
        Me.numOffsetY.Size = New System.Drawing.Size(66, 20)
        Me.numOffsetY.TabIndex = 47
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 349)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 13)
        Me.Label9.TabIndex = 52
        Me.Label9.Text = "Offset:"
        '
        'numOffsetX
        '
        Me.numOffsetX.Location = New System.Drawing.Point(7, 365)
        Me.numOffsetX.Maximum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.numOffsetX.Minimum = New Decimal(New Integer() {1600, 0, 0, -2147483648})
        Me.numOffsetX.Name = "numOffsetX"
        Me.numOffsetX.Size = New System.Drawing.Size(66, 20)
        Me.numOffsetX.TabIndex = 46
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(5, 149)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(74, 13)
        Me.Label13.TabIndex = 52
        Me.Label13.Text = "Parallax Type:"
        '
        'numImage
        '
        Me.numImage.Location = New System.Drawing.Point(7, 326)
        Me.numImage.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numImage.Name = "numImage"
        Me.numImage.Size = New System.Drawing.Size(134, 20)
        Me.numImage.TabIndex = 50
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 310)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "Image:"
        '
        'lblNightAlpha
        '
        Me.lblNightAlpha.AutoSize = True
        Me.lblNightAlpha.Location = New System.Drawing.Point(5, 112)
        Me.lblNightAlpha.Name = "lblNightAlpha"
        Me.lblNightAlpha.Size = New System.Drawing.Size(74, 13)
        Me.lblNightAlpha.TabIndex = 44
        Me.lblNightAlpha.Text = "Night Alpha: 0"
        '
        'scrlNightAlpha
        '
        Me.scrlNightAlpha.Location = New System.Drawing.Point(6, 125)
        Me.scrlNightAlpha.Maximum = 255
        Me.scrlNightAlpha.Name = "scrlNightAlpha"
        Me.scrlNightAlpha.Size = New System.Drawing.Size(133, 18)
        Me.scrlNightAlpha.TabIndex = 43
        '
        'lblParallax
        '
        Me.lblParallax.AutoSize = True
        Me.lblParallax.Location = New System.Drawing.Point(5, 189)
        Me.lblParallax.Name = "lblParallax"
        Me.lblParallax.Size = New System.Drawing.Size(56, 13)
        Me.lblParallax.TabIndex = 41
        Me.lblParallax.Text = "Parallax: 0"
        '
        'scrlParallax
        '
        Me.scrlParallax.Location = New System.Drawing.Point(6, 202)
        Me.scrlParallax.Maximum = 255
        Me.scrlParallax.Name = "scrlParallax"
        Me.scrlParallax.Size = New System.Drawing.Size(136, 18)
        Me.scrlParallax.TabIndex = 40
        '
        'cmbParallax
        '
        Me.cmbParallax.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParallax.FormattingEnabled = True
        Me.cmbParallax.Items.AddRange(New Object() {"None", "Static", "Vertical", "Horizontal", "Water"})
        Me.cmbParallax.Location = New System.Drawing.Point(8, 165)
        Me.cmbParallax.Name = "cmbParallax"
        Me.cmbParallax.Size = New System.Drawing.Size(134, 21)
        Me.cmbParallax.TabIndex = 39
        '
        'lblFogSpeed
        '
        Me.lblFogSpeed.AutoSize = True
        Me.lblFogSpeed.Location = New System.Drawing.Point(4, 81)
        Me.lblFogSpeed.Name = "lblFogSpeed"
        Me.lblFogSpeed.Size = New System.Drawing.Size(50, 13)
        Me.lblFogSpeed.TabIndex = 6
        Me.lblFogSpeed.Text = "Speed: 0"
        '
        'scrlFogSpeed
        '
        Me.scrlFogSpeed.Location = New System.Drawing.Point(7, 94)
        Me.scrlFogSpeed.Maximum = 500
        Me.scrlFogSpeed.Name = "scrlFogSpeed"
        Me.scrlFogSpeed.Size = New System.Drawing.Size(132, 18)
        Me.scrlFogSpeed.TabIndex = 5
        '
        'scrlFogOpacity
        '
        Me.scrlFogOpacity.Location = New System.Drawing.Point(6, 63)
        Me.scrlFogOpacity.Maximum = 255
        Me.scrlFogOpacity.Name = "scrlFogOpacity"
        Me.scrlFogOpacity.Size = New System.Drawing.Size(134, 18)
        Me.scrlFogOpacity.TabIndex = 4
        '
        'scrlFog
        '
        Me.scrlFog.Location = New System.Drawing.Point(6, 32)
        Me.scrlFog.Maximum = 255
        Me.scrlFog.Name = "scrlFog"
        Me.scrlFog.Size = New System.Drawing.Size(134, 18)
        Me.scrlFog.TabIndex = 3
        Me.scrlFog.Value = 1
        '
        'lblFogOpacity
        '
        Me.lblFogOpacity.AutoSize = True
        Me.lblFogOpacity.Location = New System.Drawing.Point(3, 50)
        Me.lblFogOpacity.Name = "lblFogOpacity"
        Me.lblFogOpacity.Size = New System.Drawing.Size(55, 13)
        Me.lblFogOpacity.TabIndex = 2
        Me.lblFogOpacity.Text = "Opacity: 0"
        '
        'lblFog
        '
        Me.lblFog.AutoSize = True
        Me.lblFog.Location = New System.Drawing.Point(3, 17)
        Me.lblFog.Name = "lblFog"
        Me.lblFog.Size = New System.Drawing.Size(37, 13)
        Me.lblFog.TabIndex = 0
        Me.lblFog.Text = "Fog: 0"
        '
        'cmbMapCondition
        '
        Me.cmbMapCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMapCondition.FormattingEnabled = True
        Me.cmbMapCondition.Items.AddRange(New Object() {"Normal", "Always Night", "Always Day"})
        Me.cmbMapCondition.Location = New System.Drawing.Point(5, 15)
        Me.cmbMapCondition.Name = "cmbMapCondition"
        Me.cmbMapCondition.Size = New System.Drawing.Size(138, 21)
        Me.cmbMapCondition.TabIndex = 46
        '
        'txtAmbience
        '
        Me.txtAmbience.Location = New System.Drawing.Point(5, 55)
        Me.txtAmbience.Name = "txtAmbience"
        Me.txtAmbience.Size = New System.Drawing.Size(138, 20)
        Me.txtAmbience.TabIndex = 42
        '
        'fraPuzzle
        '
        Me.fraPuzzle.Controls.Add(Me.scrlPuzzle)
        Me.fraPuzzle.Controls.Add(Me.cmbPuzzle)
        Me.fraPuzzle.Location = New System.Drawing.Point(632, 6)
        Me.fraPuzzle.Name = "fraPuzzle"
        Me.fraPuzzle.Size = New System.Drawing.Size(144, 65)
        Me.fraPuzzle.TabIndex = 12
        Me.fraPuzzle.TabStop = False
        Me.fraPuzzle.Text = "Puzzle #1"
        '
        'scrlPuzzle
        '
        Me.scrlPuzzle.LargeChange = 1
        Me.scrlPuzzle.Location = New System.Drawing.Point(6, 17)
        Me.scrlPuzzle.Maximum = 5
        Me.scrlPuzzle.Minimum = 1
        Me.scrlPuzzle.Name = "scrlPuzzle"
        Me.scrlPuzzle.Size = New System.Drawing.Size(133, 17)
        Me.scrlPuzzle.TabIndex = 48
        Me.scrlPuzzle.Value = 1
        '
        'cmbPuzzle
        '
        Me.cmbPuzzle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPuzzle.FormattingEnabled = True
        Me.cmbPuzzle.Items.AddRange(New Object() {"No NPC"})
        Me.cmbPuzzle.Location = New System.Drawing.Point(6, 36)
        Me.cmbPuzzle.Name = "cmbPuzzle"
        Me.cmbPuzzle.Size = New System.Drawing.Size(133, 21)
        Me.cmbPuzzle.TabIndex = 47
        '
        'fraDrillIndex
        '
        Me.fraDrillIndex.Controls.Add(Me.scrlDrillIndex)
        Me.fraDrillIndex.Controls.Add(Me.cmbDrillIndex)
        Me.fraDrillIndex.Location = New System.Drawing.Point(632, 71)
        Me.fraDrillIndex.Name = "fraDrillIndex"
        Me.fraDrillIndex.Size = New System.Drawing.Size(144, 65)
        Me.fraDrillIndex.TabIndex = 13
        Me.fraDrillIndex.TabStop = False
        Me.fraDrillIndex.Text = "Drill #1"
        '
        'scrlDrillIndex
        '
        Me.scrlDrillIndex.LargeChange = 1
        Me.scrlDrillIndex.Location = New System.Drawing.Point(6, 17)
        Me.scrlDrillIndex.Maximum = 5
        Me.scrlDrillIndex.Minimum = 1
        Me.scrlDrillIndex.Name = "scrlDrillIndex"
        Me.scrlDrillIndex.Size = New System.Drawing.Size(133, 17)
        Me.scrlDrillIndex.TabIndex = 48
        Me.scrlDrillIndex.Value = 1
        '
        'cmbDrillIndex
        '
        Me.cmbDrillIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDrillIndex.FormattingEnabled = True
        Me.cmbDrillIndex.Items.AddRange(New Object() {"No NPC"})
        Me.cmbDrillIndex.Location = New System.Drawing.Point(6, 36)
        Me.cmbDrillIndex.Name = "cmbDrillIndex"
        Me.cmbDrillIndex.Size = New System.Drawing.Size(133, 21)
        Me.cmbDrillIndex.TabIndex = 47
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.cmbMapCondition)
        Me.GroupBox2.Controls.Add(Me.txtAmbience)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 238)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(149, 84)
        Me.GroupBox2.TabIndex = 53
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Boot Settings"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 39)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(57, 13)
        Me.Label14.TabIndex = 49
        Me.Label14.Text = "Ambience:"
        '
        'chkPlayerStore
        '
        Me.chkPlayerStore.AutoSize = True
        Me.chkPlayerStore.Location = New System.Drawing.Point(632, 142)
        Me.chkPlayerStore.Name = "chkPlayerStore"
        Me.chkPlayerStore.Size = New System.Drawing.Size(89, 17)
        Me.chkPlayerStore.TabIndex = 74
        Me.chkPlayerStore.Text = "Player Store?"
        Me.chkPlayerStore.UseVisualStyleBackColor = True
        '
        'frmMap_Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 525)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkPlayerStore)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.fraDrillIndex)
        Me.Controls.Add(Me.fraPuzzle)
        Me.Controls.Add(Me.fraStyle)
        Me.Controls.Add(Me.fraMapSettings)
        Me.Controls.Add(Me.fraMapLinks)
        Me.Controls.Add(Me.fraBootSettings)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.fraNpcs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMap_Settings"
        Me.Text = "Map Editor - Properties"
        Me.GroupBox1.ResumeLayout(False)
        Me.fraBootSettings.ResumeLayout(False)
        Me.fraBootSettings.PerformLayout()
        Me.fraMapLinks.ResumeLayout(False)
        Me.fraMapLinks.PerformLayout()
        Me.fraMapSettings.ResumeLayout(False)
        Me.fraMapSettings.PerformLayout()
        CType(Me.numInstances, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraNpcs.ResumeLayout(False)
        Me.fraStyle.ResumeLayout(False)
        Me.fraStyle.PerformLayout()
        CType(Me.numOffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPuzzle.ResumeLayout(False)
        Me.fraDrillIndex.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaxY As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMaxX As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fraBootSettings As System.Windows.Forms.GroupBox
    Friend WithEvents txtBootY As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtBootX As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtBootMap As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents fraMapLinks As System.Windows.Forms.GroupBox
    Friend WithEvents txtDown As System.Windows.Forms.TextBox
    Friend WithEvents txtLeft As System.Windows.Forms.TextBox
    Friend WithEvents lblMap As System.Windows.Forms.Label
    Friend WithEvents txtRight As System.Windows.Forms.TextBox
    Friend WithEvents txtUp As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents fraMapSettings As System.Windows.Forms.GroupBox
    Friend WithEvents lblMoral As System.Windows.Forms.Label
    Friend WithEvents fraNpcs As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox23 As System.Windows.Forms.ComboBox
    Friend WithEvents fraStyle As System.Windows.Forms.GroupBox
    Friend WithEvents scrlFog As System.Windows.Forms.HScrollBar
    Friend WithEvents lblFogOpacity As System.Windows.Forms.Label
    Friend WithEvents lblFog As System.Windows.Forms.Label
    Friend WithEvents scrlFogSpeed As System.Windows.Forms.HScrollBar
    Friend WithEvents scrlFogOpacity As System.Windows.Forms.HScrollBar
    Friend WithEvents lblFogSpeed As System.Windows.Forms.Label
    Friend WithEvents txtTileB As System.Windows.Forms.TextBox
    Friend WithEvents txtTileA As System.Windows.Forms.TextBox
    Friend WithEvents cmbDayNight As System.Windows.Forms.ComboBox
    Friend WithEvents cmbParallax As System.Windows.Forms.ComboBox
    Friend WithEvents scrlParallax As System.Windows.Forms.HScrollBar
    Friend WithEvents lblParallax As System.Windows.Forms.Label
    Friend WithEvents txtAmbience As System.Windows.Forms.TextBox
    Friend WithEvents lblNightAlpha As System.Windows.Forms.Label
    Friend WithEvents scrlNightAlpha As System.Windows.Forms.HScrollBar
    Friend WithEvents lstMapNpcs As System.Windows.Forms.ListBox
    Friend WithEvents cmbMapNpcs As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSaveNPC As System.Windows.Forms.Button
    Friend WithEvents cmdDelNPC As System.Windows.Forms.Button
    Friend WithEvents numInstances As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbMapCondition As System.Windows.Forms.ComboBox
    Friend WithEvents fraPuzzle As System.Windows.Forms.GroupBox
    Friend WithEvents scrlPuzzle As System.Windows.Forms.HScrollBar
    Friend WithEvents cmbPuzzle As System.Windows.Forms.ComboBox
    Friend WithEvents fraDrillIndex As System.Windows.Forms.GroupBox
    Friend WithEvents scrlDrillIndex As System.Windows.Forms.HScrollBar
    Friend WithEvents cmbDrillIndex As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMapRegion As System.Windows.Forms.ComboBox
    Friend WithEvents numImage As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents numOffsetX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numOffsetY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbMoral As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtBackgroundColor As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtESName As System.Windows.Forms.TextBox
    Friend WithEvents btnDefaultMapSize As System.Windows.Forms.Button
    Friend WithEvents chkPlayerStore As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_UI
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
        Me.fraFrames = New System.Windows.Forms.GroupBox()
        Me.lblUse = New System.Windows.Forms.Label()
        Me.chkBlockCast = New System.Windows.Forms.CheckBox()
        Me.chkBlockMovement = New System.Windows.Forms.CheckBox()
        Me.chkZoom = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbDefaultScreenPosition = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.numDefaultY = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.numDefaultX = New System.Windows.Forms.NumericUpDown()
        Me.cmbUIName = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkEscape = New System.Windows.Forms.CheckBox()
        Me.numUIY = New System.Windows.Forms.NumericUpDown()
        Me.numUIX = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbScreenPosition = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkUP = New System.Windows.Forms.CheckBox()
        Me.numCloseY = New System.Windows.Forms.NumericUpDown()
        Me.chkPress = New System.Windows.Forms.CheckBox()
        Me.numCloseX = New System.Windows.Forms.NumericUpDown()
        Me.chkDrag = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblGUIHeight = New System.Windows.Forms.Label()
        Me.lblGUIWidth = New System.Windows.Forms.Label()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.fraButton = New System.Windows.Forms.GroupBox()
        Me.chkFlipVertical = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtButtonColor = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtButtonName = New System.Windows.Forms.TextBox()
        Me.chkFlipHorizontal = New System.Windows.Forms.CheckBox()
        Me.lblButtonHeight = New System.Windows.Forms.Label()
        Me.lblButtonWidth = New System.Windows.Forms.Label()
        Me.txtSound = New System.Windows.Forms.TextBox()
        Me.lstSound = New System.Windows.Forms.ListBox()
        Me.lblGUIButtonPic = New System.Windows.Forms.Label()
        Me.scrlGUIButtonPic = New System.Windows.Forms.HScrollBar()
        Me.txtGUIButtonHeight = New System.Windows.Forms.TextBox()
        Me.txtGUIButtonWidth = New System.Windows.Forms.TextBox()
        Me.lblGUIButtonY = New System.Windows.Forms.Label()
        Me.scrlGUIButtonY = New System.Windows.Forms.HScrollBar()
        Me.lblGUIButtonX = New System.Windows.Forms.Label()
        Me.scrlGUIButtonX = New System.Windows.Forms.HScrollBar()
        Me.lblGUIButton = New System.Windows.Forms.Label()
        Me.scrlGUIButton = New System.Windows.Forms.HScrollBar()
        Me.scrlButtons = New System.Windows.Forms.HScrollBar()
        Me.chkGUIVisible = New System.Windows.Forms.CheckBox()
        Me.lblGUISprite = New System.Windows.Forms.Label()
        Me.scrlGUISprite = New System.Windows.Forms.HScrollBar()
        Me.txtGUIHeight = New System.Windows.Forms.TextBox()
        Me.txtGUIWidth = New System.Windows.Forms.TextBox()
        Me.lblUI = New System.Windows.Forms.Label()
        Me.scrlUI = New System.Windows.Forms.HScrollBar()
        Me.lblGUIY = New System.Windows.Forms.Label()
        Me.lblGUIX = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.picButtons = New System.Windows.Forms.PictureBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.chkDisplayZoom = New System.Windows.Forms.CheckBox()
        Me.cmbZoomResolution = New System.Windows.Forms.ComboBox()
        Me.fraFrames.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numDefaultY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDefaultX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUIY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUIX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCloseY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCloseX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraButton.SuspendLayout()
        CType(Me.picButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraFrames
        '
        Me.fraFrames.Controls.Add(Me.cmbZoomResolution)
        Me.fraFrames.Controls.Add(Me.lblUse)
        Me.fraFrames.Controls.Add(Me.chkBlockCast)
        Me.fraFrames.Controls.Add(Me.chkBlockMovement)
        Me.fraFrames.Controls.Add(Me.chkZoom)
        Me.fraFrames.Controls.Add(Me.GroupBox1)
        Me.fraFrames.Controls.Add(Me.cmbUIName)
        Me.fraFrames.Controls.Add(Me.Label7)
        Me.fraFrames.Controls.Add(Me.chkEscape)
        Me.fraFrames.Controls.Add(Me.numUIY)
        Me.fraFrames.Controls.Add(Me.numUIX)
        Me.fraFrames.Controls.Add(Me.Label6)
        Me.fraFrames.Controls.Add(Me.cmbScreenPosition)
        Me.fraFrames.Controls.Add(Me.Label5)
        Me.fraFrames.Controls.Add(Me.Label4)
        Me.fraFrames.Controls.Add(Me.chkUP)
        Me.fraFrames.Controls.Add(Me.numCloseY)
        Me.fraFrames.Controls.Add(Me.chkPress)
        Me.fraFrames.Controls.Add(Me.numCloseX)
        Me.fraFrames.Controls.Add(Me.chkDrag)
        Me.fraFrames.Controls.Add(Me.Label1)
        Me.fraFrames.Controls.Add(Me.lblGUIHeight)
        Me.fraFrames.Controls.Add(Me.lblGUIWidth)
        Me.fraFrames.Controls.Add(Me.txtMax)
        Me.fraFrames.Controls.Add(Me.fraButton)
        Me.fraFrames.Controls.Add(Me.chkGUIVisible)
        Me.fraFrames.Controls.Add(Me.lblGUISprite)
        Me.fraFrames.Controls.Add(Me.scrlGUISprite)
        Me.fraFrames.Controls.Add(Me.txtGUIHeight)
        Me.fraFrames.Controls.Add(Me.txtGUIWidth)
        Me.fraFrames.Controls.Add(Me.lblUI)
        Me.fraFrames.Controls.Add(Me.scrlUI)
        Me.fraFrames.Controls.Add(Me.lblGUIY)
        Me.fraFrames.Controls.Add(Me.lblGUIX)
        Me.fraFrames.Location = New System.Drawing.Point(198, 38)
        Me.fraFrames.Name = "fraFrames"
        Me.fraFrames.Size = New System.Drawing.Size(437, 612)
        Me.fraFrames.TabIndex = 20
        Me.fraFrames.TabStop = False
        Me.fraFrames.Text = "UI"
        '
        'lblUse
        '
        Me.lblUse.AutoSize = True
        Me.lblUse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUse.ForeColor = System.Drawing.Color.Green
        Me.lblUse.Location = New System.Drawing.Point(301, 234)
        Me.lblUse.Name = "lblUse"
        Me.lblUse.Size = New System.Drawing.Size(49, 13)
        Me.lblUse.TabIndex = 78
        Me.lblUse.Text = "Ussage"
        '
        'chkBlockCast
        '
        Me.chkBlockCast.AutoSize = True
        Me.chkBlockCast.Location = New System.Drawing.Point(193, 230)
        Me.chkBlockCast.Name = "chkBlockCast"
        Me.chkBlockCast.Size = New System.Drawing.Size(92, 17)
        Me.chkBlockCast.TabIndex = 94
        Me.chkBlockCast.Text = "Bloquear Cast"
        Me.chkBlockCast.UseVisualStyleBackColor = True
        '
        'chkBlockMovement
        '
        Me.chkBlockMovement.AutoSize = True
        Me.chkBlockMovement.Location = New System.Drawing.Point(193, 208)
        Me.chkBlockMovement.Name = "chkBlockMovement"
        Me.chkBlockMovement.Size = New System.Drawing.Size(125, 17)
        Me.chkBlockMovement.TabIndex = 93
        Me.chkBlockMovement.Text = "Bloquear Movimiento"
        Me.chkBlockMovement.UseVisualStyleBackColor = True
        '
        'chkZoom
        '
        Me.chkZoom.AutoSize = True
        Me.chkZoom.Location = New System.Drawing.Point(193, 189)
        Me.chkZoom.Name = "chkZoom"
        Me.chkZoom.Size = New System.Drawing.Size(53, 17)
        Me.chkZoom.TabIndex = 92
        Me.chkZoom.Text = "Zoom"
        Me.chkZoom.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbDefaultScreenPosition)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.numDefaultY)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.numDefaultX)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 172)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(169, 88)
        Me.GroupBox1.TabIndex = 91
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Posición por Defecto"
        '
        'cmbDefaultScreenPosition
        '
        Me.cmbDefaultScreenPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDefaultScreenPosition.FormattingEnabled = True
        Me.cmbDefaultScreenPosition.Items.AddRange(New Object() {"None", "CENTER", "CENTER:Left", "CENTER:Right", "CENTER:Top", "CENTER:Bottom", "LEFT:Top", "LEFT:Bottom", "RIGHT:Top", "RIGHT:Bottom"})
        Me.cmbDefaultScreenPosition.Location = New System.Drawing.Point(6, 19)
        Me.cmbDefaultScreenPosition.Name = "cmbDefaultScreenPosition"
        Me.cmbDefaultScreenPosition.Size = New System.Drawing.Size(157, 21)
        Me.cmbDefaultScreenPosition.TabIndex = 91
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 43)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(54, 13)
        Me.Label11.TabIndex = 87
        Me.Label11.Text = "Default X:"
        '
        'numDefaultY
        '
        Me.numDefaultY.Location = New System.Drawing.Point(91, 59)
        Me.numDefaultY.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.numDefaultY.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numDefaultY.Name = "numDefaultY"
        Me.numDefaultY.Size = New System.Drawing.Size(72, 20)
        Me.numDefaultY.TabIndex = 90
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(88, 43)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(54, 13)
        Me.Label10.TabIndex = 88
        Me.Label10.Text = "Default Y:"
        '
        'numDefaultX
        '
        Me.numDefaultX.Location = New System.Drawing.Point(6, 60)
        Me.numDefaultX.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.numDefaultX.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numDefaultX.Name = "numDefaultX"
        Me.numDefaultX.Size = New System.Drawing.Size(72, 20)
        Me.numDefaultX.TabIndex = 89
        '
        'cmbUIName
        '
        Me.cmbUIName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUIName.FormattingEnabled = True
        Me.cmbUIName.Items.AddRange(New Object() {"None", "CENTER", "CENTER:Left", "CENTER:Right", "CENTER:Top", "CENTER:Bottom", "LEFT:Top", "LEFT:Bottom", "RIGHT:Top", "RIGHT:Bottom"})
        Me.cmbUIName.Location = New System.Drawing.Point(211, 145)
        Me.cmbUIName.Name = "cmbUIName"
        Me.cmbUIName.Size = New System.Drawing.Size(190, 21)
        Me.cmbUIName.TabIndex = 86
        '
        'Label7
        '
        Me.Label7.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(208, 129)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 13)
        Me.Label7.TabIndex = 85
        Me.Label7.Text = "Nombre de interfaz"
        '
        'chkEscape
        '
        Me.chkEscape.AutoSize = True
        Me.chkEscape.Location = New System.Drawing.Point(9, 149)
        Me.chkEscape.Name = "chkEscape"
        Me.chkEscape.Size = New System.Drawing.Size(62, 17)
        Me.chkEscape.TabIndex = 83
        Me.chkEscape.Text = "Escape"
        Me.chkEscape.UseVisualStyleBackColor = True
        '
        'numUIY
        '
        Me.numUIY.Location = New System.Drawing.Point(204, 65)
        Me.numUIY.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.numUIY.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numUIY.Name = "numUIY"
        Me.numUIY.Size = New System.Drawing.Size(85, 20)
        Me.numUIY.TabIndex = 82
        '
        'numUIX
        '
        Me.numUIX.Location = New System.Drawing.Point(204, 28)
        Me.numUIX.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.numUIX.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numUIX.Name = "numUIX"
        Me.numUIX.Size = New System.Drawing.Size(85, 20)
        Me.numUIX.TabIndex = 81
        '
        'Label6
        '
        Me.Label6.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(81, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(81, 13)
        Me.Label6.TabIndex = 80
        Me.Label6.Text = "Screen Position"
        '
        'cmbScreenPosition
        '
        Me.cmbScreenPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScreenPosition.FormattingEnabled = True
        Me.cmbScreenPosition.Items.AddRange(New Object() {"None", "CENTER", "CENTER:Left", "CENTER:Right", "CENTER:Top", "CENTER:Bottom", "LEFT:Top", "LEFT:Bottom", "RIGHT:Top", "RIGHT:Bottom"})
        Me.cmbScreenPosition.Location = New System.Drawing.Point(84, 88)
        Me.cmbScreenPosition.Name = "cmbScreenPosition"
        Me.cmbScreenPosition.Size = New System.Drawing.Size(110, 21)
        Me.cmbScreenPosition.TabIndex = 79
        '
        'Label5
        '
        Me.Label5.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(144, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.TabIndex = 74
        Me.Label5.Text = "Equiz Y"
        '
        'Label4
        '
        Me.Label4.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(81, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 13)
        Me.Label4.TabIndex = 73
        Me.Label4.Text = "Equiz X"
        '
        'chkUP
        '
        Me.chkUP.AutoSize = True
        Me.chkUP.Location = New System.Drawing.Point(9, 129)
        Me.chkUP.Name = "chkUP"
        Me.chkUP.Size = New System.Drawing.Size(46, 17)
        Me.chkUP.TabIndex = 78
        Me.chkUP.Text = "Up?"
        Me.chkUP.UseVisualStyleBackColor = True
        '
        'numCloseY
        '
        Me.numCloseY.Location = New System.Drawing.Point(147, 128)
        Me.numCloseY.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numCloseY.Name = "numCloseY"
        Me.numCloseY.Size = New System.Drawing.Size(58, 20)
        Me.numCloseY.TabIndex = 72
        '
        'chkPress
        '
        Me.chkPress.AutoSize = True
        Me.chkPress.Location = New System.Drawing.Point(9, 111)
        Me.chkPress.Name = "chkPress"
        Me.chkPress.Size = New System.Drawing.Size(52, 17)
        Me.chkPress.TabIndex = 77
        Me.chkPress.Text = "Press"
        Me.chkPress.UseVisualStyleBackColor = True
        '
        'numCloseX
        '
        Me.numCloseX.Location = New System.Drawing.Point(84, 128)
        Me.numCloseX.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numCloseX.Name = "numCloseX"
        Me.numCloseX.Size = New System.Drawing.Size(57, 20)
        Me.numCloseX.TabIndex = 71
        '
        'chkDrag
        '
        Me.chkDrag.AutoSize = True
        Me.chkDrag.Location = New System.Drawing.Point(9, 88)
        Me.chkDrag.Name = "chkDrag"
        Me.chkDrag.Size = New System.Drawing.Size(55, 17)
        Me.chkDrag.TabIndex = 76
        Me.chkDrag.Text = "Drag?"
        Me.chkDrag.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(201, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "¿How many buttons?"
        '
        'lblGUIHeight
        '
        Me.lblGUIHeight.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblGUIHeight.AutoSize = True
        Me.lblGUIHeight.Location = New System.Drawing.Point(292, 54)
        Me.lblGUIHeight.Name = "lblGUIHeight"
        Me.lblGUIHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblGUIHeight.TabIndex = 69
        Me.lblGUIHeight.Text = "Height"
        '
        'lblGUIWidth
        '
        Me.lblGUIWidth.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblGUIWidth.AutoSize = True
        Me.lblGUIWidth.Location = New System.Drawing.Point(292, 12)
        Me.lblGUIWidth.Name = "lblGUIWidth"
        Me.lblGUIWidth.Size = New System.Drawing.Size(35, 13)
        Me.lblGUIWidth.TabIndex = 68
        Me.lblGUIWidth.Text = "Width"
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(204, 105)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(108, 20)
        Me.txtMax.TabIndex = 67
        '
        'fraButton
        '
        Me.fraButton.Controls.Add(Me.chkFlipVertical)
        Me.fraButton.Controls.Add(Me.Label9)
        Me.fraButton.Controls.Add(Me.txtButtonColor)
        Me.fraButton.Controls.Add(Me.Label8)
        Me.fraButton.Controls.Add(Me.txtButtonName)
        Me.fraButton.Controls.Add(Me.chkFlipHorizontal)
        Me.fraButton.Controls.Add(Me.lblButtonHeight)
        Me.fraButton.Controls.Add(Me.lblButtonWidth)
        Me.fraButton.Controls.Add(Me.txtSound)
        Me.fraButton.Controls.Add(Me.lstSound)
        Me.fraButton.Controls.Add(Me.lblGUIButtonPic)
        Me.fraButton.Controls.Add(Me.scrlGUIButtonPic)
        Me.fraButton.Controls.Add(Me.txtGUIButtonHeight)
        Me.fraButton.Controls.Add(Me.txtGUIButtonWidth)
        Me.fraButton.Controls.Add(Me.lblGUIButtonY)
        Me.fraButton.Controls.Add(Me.scrlGUIButtonY)
        Me.fraButton.Controls.Add(Me.lblGUIButtonX)
        Me.fraButton.Controls.Add(Me.scrlGUIButtonX)
        Me.fraButton.Controls.Add(Me.lblGUIButton)
        Me.fraButton.Controls.Add(Me.scrlGUIButton)
        Me.fraButton.Controls.Add(Me.scrlButtons)
        Me.fraButton.Location = New System.Drawing.Point(5, 330)
        Me.fraButton.Name = "fraButton"
        Me.fraButton.Size = New System.Drawing.Size(399, 269)
        Me.fraButton.TabIndex = 66
        Me.fraButton.TabStop = False
        Me.fraButton.Text = "Buttons: 0"
        '
        'chkFlipVertical
        '
        Me.chkFlipVertical.AutoSize = True
        Me.chkFlipVertical.Location = New System.Drawing.Point(284, 161)
        Me.chkFlipVertical.Name = "chkFlipVertical"
        Me.chkFlipVertical.Size = New System.Drawing.Size(61, 17)
        Me.chkFlipVertical.TabIndex = 89
        Me.chkFlipVertical.Text = "Vertical"
        Me.chkFlipVertical.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(182, 227)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(34, 13)
        Me.Label9.TabIndex = 88
        Me.Label9.Text = "Color:"
        '
        'txtButtonColor
        '
        Me.txtButtonColor.Location = New System.Drawing.Point(185, 243)
        Me.txtButtonColor.Name = "txtButtonColor"
        Me.txtButtonColor.Size = New System.Drawing.Size(207, 20)
        Me.txtButtonColor.TabIndex = 87
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(182, 179)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 13)
        Me.Label8.TabIndex = 86
        Me.Label8.Text = "Nombre:"
        '
        'txtButtonName
        '
        Me.txtButtonName.Location = New System.Drawing.Point(185, 195)
        Me.txtButtonName.Name = "txtButtonName"
        Me.txtButtonName.Size = New System.Drawing.Size(207, 20)
        Me.txtButtonName.TabIndex = 85
        '
        'chkFlipHorizontal
        '
        Me.chkFlipHorizontal.AutoSize = True
        Me.chkFlipHorizontal.Location = New System.Drawing.Point(186, 161)
        Me.chkFlipHorizontal.Name = "chkFlipHorizontal"
        Me.chkFlipHorizontal.Size = New System.Drawing.Size(92, 17)
        Me.chkFlipHorizontal.TabIndex = 84
        Me.chkFlipHorizontal.Text = "Flip Horizontal"
        Me.chkFlipHorizontal.UseVisualStyleBackColor = True
        '
        'lblButtonHeight
        '
        Me.lblButtonHeight.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblButtonHeight.AutoSize = True
        Me.lblButtonHeight.Location = New System.Drawing.Point(93, 148)
        Me.lblButtonHeight.Name = "lblButtonHeight"
        Me.lblButtonHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblButtonHeight.TabIndex = 70
        Me.lblButtonHeight.Text = "Height"
        '
        'lblButtonWidth
        '
        Me.lblButtonWidth.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblButtonWidth.AutoSize = True
        Me.lblButtonWidth.Location = New System.Drawing.Point(12, 148)
        Me.lblButtonWidth.Name = "lblButtonWidth"
        Me.lblButtonWidth.Size = New System.Drawing.Size(35, 13)
        Me.lblButtonWidth.TabIndex = 69
        Me.lblButtonWidth.Text = "Width"
        '
        'txtSound
        '
        Me.txtSound.Location = New System.Drawing.Point(186, 135)
        Me.txtSound.Name = "txtSound"
        Me.txtSound.Size = New System.Drawing.Size(207, 20)
        Me.txtSound.TabIndex = 67
        '
        'lstSound
        '
        Me.lstSound.FormattingEnabled = True
        Me.lstSound.Location = New System.Drawing.Point(186, 21)
        Me.lstSound.Name = "lstSound"
        Me.lstSound.ScrollAlwaysVisible = True
        Me.lstSound.Size = New System.Drawing.Size(207, 108)
        Me.lstSound.TabIndex = 66
        '
        'lblGUIButtonPic
        '
        Me.lblGUIButtonPic.AutoSize = True
        Me.lblGUIButtonPic.Location = New System.Drawing.Point(11, 187)
        Me.lblGUIButtonPic.Name = "lblGUIButtonPic"
        Me.lblGUIButtonPic.Size = New System.Drawing.Size(36, 13)
        Me.lblGUIButtonPic.TabIndex = 65
        Me.lblGUIButtonPic.Text = "PIC: 0"
        '
        'scrlGUIButtonPic
        '
        Me.scrlGUIButtonPic.LargeChange = 1
        Me.scrlGUIButtonPic.Location = New System.Drawing.Point(14, 200)
        Me.scrlGUIButtonPic.Maximum = 255
        Me.scrlGUIButtonPic.Name = "scrlGUIButtonPic"
        Me.scrlGUIButtonPic.Size = New System.Drawing.Size(168, 15)
        Me.scrlGUIButtonPic.TabIndex = 64
        '
        'txtGUIButtonHeight
        '
        Me.txtGUIButtonHeight.Location = New System.Drawing.Point(96, 164)
        Me.txtGUIButtonHeight.Name = "txtGUIButtonHeight"
        Me.txtGUIButtonHeight.Size = New System.Drawing.Size(83, 20)
        Me.txtGUIButtonHeight.TabIndex = 63
        '
        'txtGUIButtonWidth
        '
        Me.txtGUIButtonWidth.Location = New System.Drawing.Point(14, 164)
        Me.txtGUIButtonWidth.Name = "txtGUIButtonWidth"
        Me.txtGUIButtonWidth.Size = New System.Drawing.Size(76, 20)
        Me.txtGUIButtonWidth.TabIndex = 62
        '
        'lblGUIButtonY
        '
        Me.lblGUIButtonY.AutoSize = True
        Me.lblGUIButtonY.Location = New System.Drawing.Point(11, 110)
        Me.lblGUIButtonY.Name = "lblGUIButtonY"
        Me.lblGUIButtonY.Size = New System.Drawing.Size(26, 13)
        Me.lblGUIButtonY.TabIndex = 55
        Me.lblGUIButtonY.Text = "Y: 0"
        '
        'scrlGUIButtonY
        '
        Me.scrlGUIButtonY.LargeChange = 1
        Me.scrlGUIButtonY.Location = New System.Drawing.Point(14, 123)
        Me.scrlGUIButtonY.Maximum = 5000
        Me.scrlGUIButtonY.Name = "scrlGUIButtonY"
        Me.scrlGUIButtonY.Size = New System.Drawing.Size(168, 15)
        Me.scrlGUIButtonY.TabIndex = 54
        '
        'lblGUIButtonX
        '
        Me.lblGUIButtonX.AutoSize = True
        Me.lblGUIButtonX.Location = New System.Drawing.Point(11, 82)
        Me.lblGUIButtonX.Name = "lblGUIButtonX"
        Me.lblGUIButtonX.Size = New System.Drawing.Size(26, 13)
        Me.lblGUIButtonX.TabIndex = 53
        Me.lblGUIButtonX.Text = "X: 0"
        '
        'scrlGUIButtonX
        '
        Me.scrlGUIButtonX.LargeChange = 1
        Me.scrlGUIButtonX.Location = New System.Drawing.Point(14, 95)
        Me.scrlGUIButtonX.Maximum = 5000
        Me.scrlGUIButtonX.Minimum = -320
        Me.scrlGUIButtonX.Name = "scrlGUIButtonX"
        Me.scrlGUIButtonX.Size = New System.Drawing.Size(168, 15)
        Me.scrlGUIButtonX.TabIndex = 52
        '
        'lblGUIButton
        '
        Me.lblGUIButton.AutoSize = True
        Me.lblGUIButton.Location = New System.Drawing.Point(11, 50)
        Me.lblGUIButton.Name = "lblGUIButton"
        Me.lblGUIButton.Size = New System.Drawing.Size(50, 13)
        Me.lblGUIButton.TabIndex = 51
        Me.lblGUIButton.Text = "Button: 0"
        '
        'scrlGUIButton
        '
        Me.scrlGUIButton.LargeChange = 1
        Me.scrlGUIButton.Location = New System.Drawing.Point(14, 63)
        Me.scrlGUIButton.Maximum = 500
        Me.scrlGUIButton.Name = "scrlGUIButton"
        Me.scrlGUIButton.Size = New System.Drawing.Size(168, 15)
        Me.scrlGUIButton.TabIndex = 50
        '
        'scrlButtons
        '
        Me.scrlButtons.LargeChange = 1
        Me.scrlButtons.Location = New System.Drawing.Point(12, 21)
        Me.scrlButtons.Maximum = 10
        ' Mono raises ValueChanged when Minimum passes Value; .NET moves the value silently.
        RemoveHandler Me.scrlButtons.ValueChanged, AddressOf scrlButtons_Scroll
        Me.scrlButtons.Minimum = 1
        AddHandler Me.scrlButtons.ValueChanged, AddressOf scrlButtons_Scroll
        Me.scrlButtons.Name = "scrlButtons"
        Me.scrlButtons.Size = New System.Drawing.Size(170, 15)
        Me.scrlButtons.TabIndex = 11
        Me.scrlButtons.Value = 1
        '
        'chkGUIVisible
        '
        Me.chkGUIVisible.AutoSize = True
        Me.chkGUIVisible.Location = New System.Drawing.Point(9, 69)
        Me.chkGUIVisible.Name = "chkGUIVisible"
        Me.chkGUIVisible.Size = New System.Drawing.Size(62, 17)
        Me.chkGUIVisible.TabIndex = 65
        Me.chkGUIVisible.Text = "Visible?"
        Me.chkGUIVisible.UseVisualStyleBackColor = True
        '
        'lblGUISprite
        '
        Me.lblGUISprite.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblGUISprite.AutoSize = True
        Me.lblGUISprite.Location = New System.Drawing.Point(8, 14)
        Me.lblGUISprite.Name = "lblGUISprite"
        Me.lblGUISprite.Size = New System.Drawing.Size(46, 13)
        Me.lblGUISprite.TabIndex = 63
        Me.lblGUISprite.Text = "Sprite: 0"
        '
        'scrlGUISprite
        '
        Me.scrlGUISprite.LargeChange = 1
        Me.scrlGUISprite.Location = New System.Drawing.Point(11, 27)
        Me.scrlGUISprite.Maximum = 255
        Me.scrlGUISprite.Name = "scrlGUISprite"
        Me.scrlGUISprite.Size = New System.Drawing.Size(152, 12)
        Me.scrlGUISprite.TabIndex = 62
        '
        'txtGUIHeight
        '
        Me.txtGUIHeight.Location = New System.Drawing.Point(295, 67)
        Me.txtGUIHeight.Name = "txtGUIHeight"
        Me.txtGUIHeight.Size = New System.Drawing.Size(85, 20)
        Me.txtGUIHeight.TabIndex = 61
        '
        'txtGUIWidth
        '
        Me.txtGUIWidth.Location = New System.Drawing.Point(295, 28)
        Me.txtGUIWidth.Name = "txtGUIWidth"
        Me.txtGUIWidth.Size = New System.Drawing.Size(86, 20)
        Me.txtGUIWidth.TabIndex = 60
        '
        'lblUI
        '
        Me.lblUI.AutoSize = True
        Me.lblUI.Location = New System.Drawing.Point(8, 41)
        Me.lblUI.Name = "lblUI"
        Me.lblUI.Size = New System.Drawing.Size(63, 13)
        Me.lblUI.TabIndex = 59
        Me.lblUI.Text = "Type: None"
        '
        'scrlUI
        '
        Me.scrlUI.LargeChange = 1
        Me.scrlUI.Location = New System.Drawing.Point(11, 54)
        Me.scrlUI.Name = "scrlUI"
        Me.scrlUI.Size = New System.Drawing.Size(152, 12)
        Me.scrlUI.TabIndex = 58
        '
        'lblGUIY
        '
        Me.lblGUIY.AutoSize = True
        Me.lblGUIY.Location = New System.Drawing.Point(201, 49)
        Me.lblGUIY.Name = "lblGUIY"
        Me.lblGUIY.Size = New System.Drawing.Size(42, 13)
        Me.lblGUIY.TabIndex = 55
        Me.lblGUIY.Text = "Y - Top"
        '
        'lblGUIX
        '
        Me.lblGUIX.AutoSize = True
        Me.lblGUIX.Location = New System.Drawing.Point(201, 11)
        Me.lblGUIX.Name = "lblGUIX"
        Me.lblGUIX.Size = New System.Drawing.Size(41, 13)
        Me.lblGUIX.TabIndex = 54
        Me.lblGUIX.Text = "X - Left"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(198, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(437, 20)
        Me.txtName.TabIndex = 19
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(180, 576)
        Me.lstIndex.TabIndex = 18
        '
        'picButtons
        '
        Me.picButtons.BackColor = System.Drawing.Color.Black
        Me.picButtons.Location = New System.Drawing.Point(641, 12)
        Me.picButtons.Name = "picButtons"
        Me.picButtons.Size = New System.Drawing.Size(848, 666)
        Me.picButtons.TabIndex = 21
        Me.picButtons.TabStop = False
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(1183, 684)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(150, 35)
        Me.cmdSave.TabIndex = 23
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(1339, 684)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(150, 35)
        Me.cmdClose.TabIndex = 22
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'chkDisplayZoom
        '
        Me.chkDisplayZoom.AutoSize = True
        Me.chkDisplayZoom.Location = New System.Drawing.Point(641, 684)
        Me.chkDisplayZoom.Name = "chkDisplayZoom"
        Me.chkDisplayZoom.Size = New System.Drawing.Size(53, 17)
        Me.chkDisplayZoom.TabIndex = 24
        Me.chkDisplayZoom.Text = "Zoom"
        Me.chkDisplayZoom.UseVisualStyleBackColor = True
        '
        'cmbZoomResolution
        '
        Me.cmbZoomResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZoomResolution.FormattingEnabled = True
        Me.cmbZoomResolution.Items.AddRange(New Object() {"None", "CENTER", "CENTER:Left", "CENTER:Right", "CENTER:Top", "CENTER:Bottom", "LEFT:Top", "LEFT:Bottom", "RIGHT:Top", "RIGHT:Bottom"})
        Me.cmbZoomResolution.Location = New System.Drawing.Point(9, 266)
        Me.cmbZoomResolution.Name = "cmbZoomResolution"
        Me.cmbZoomResolution.Size = New System.Drawing.Size(157, 21)
        Me.cmbZoomResolution.TabIndex = 95
        '
        'frmEditor_UI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1501, 727)
        Me.Controls.Add(Me.chkDisplayZoom)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.picButtons)
        Me.Controls.Add(Me.fraFrames)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lstIndex)
        Me.Name = "frmEditor_UI"
        Me.Text = "UI Editor"
        Me.fraFrames.ResumeLayout(False)
        Me.fraFrames.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numDefaultY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDefaultX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUIY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUIX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCloseY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCloseX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraButton.ResumeLayout(False)
        Me.fraButton.PerformLayout()
        CType(Me.picButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fraFrames As System.Windows.Forms.GroupBox
    Friend WithEvents lblUI As System.Windows.Forms.Label
    Friend WithEvents scrlUI As System.Windows.Forms.HScrollBar
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lstIndex As System.Windows.Forms.ListBox
    Friend WithEvents txtGUIHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtGUIWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblGUISprite As System.Windows.Forms.Label
    Friend WithEvents scrlGUISprite As System.Windows.Forms.HScrollBar
    Friend WithEvents picButtons As System.Windows.Forms.PictureBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents chkGUIVisible As System.Windows.Forms.CheckBox
    Friend WithEvents fraButton As System.Windows.Forms.GroupBox
    Friend WithEvents lblGUIButtonX As System.Windows.Forms.Label
    Friend WithEvents scrlGUIButtonX As System.Windows.Forms.HScrollBar
    Friend WithEvents lblGUIButton As System.Windows.Forms.Label
    Friend WithEvents scrlGUIButton As System.Windows.Forms.HScrollBar
    Friend WithEvents scrlButtons As System.Windows.Forms.HScrollBar
    Friend WithEvents lblGUIButtonY As System.Windows.Forms.Label
    Friend WithEvents scrlGUIButtonY As System.Windows.Forms.HScrollBar
    Friend WithEvents txtGUIButtonHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtGUIButtonWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblGUIButtonPic As System.Windows.Forms.Label
    Friend WithEvents scrlGUIButtonPic As System.Windows.Forms.HScrollBar
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents lblGUIWidth As Windows.Forms.Label
    Friend WithEvents lblGUIHeight As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents lblGUIY As Windows.Forms.Label
    Friend WithEvents lblGUIX As Windows.Forms.Label
    Friend WithEvents chkDrag As Windows.Forms.CheckBox
    Friend WithEvents chkPress As Windows.Forms.CheckBox
    Friend WithEvents chkUP As Windows.Forms.CheckBox
    Friend WithEvents txtSound As Windows.Forms.TextBox
    Friend WithEvents lstSound As Windows.Forms.ListBox
    Friend WithEvents chkDisplayZoom As Windows.Forms.CheckBox
    Friend WithEvents lblUse As Windows.Forms.Label
    Friend WithEvents lblButtonHeight As Windows.Forms.Label
    Friend WithEvents lblButtonWidth As Windows.Forms.Label
    Friend WithEvents numCloseY As Windows.Forms.NumericUpDown
    Friend WithEvents numCloseX As Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents cmbScreenPosition As Windows.Forms.ComboBox
    Friend WithEvents numUIX As Windows.Forms.NumericUpDown
    Friend WithEvents numUIY As Windows.Forms.NumericUpDown
    Friend WithEvents chkEscape As Windows.Forms.CheckBox
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents cmbUIName As Windows.Forms.ComboBox
    Friend WithEvents chkFlipHorizontal As Windows.Forms.CheckBox
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents txtButtonName As Windows.Forms.TextBox
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents txtButtonColor As Windows.Forms.TextBox
    Friend WithEvents chkFlipVertical As Windows.Forms.CheckBox
    Friend WithEvents numDefaultY As Windows.Forms.NumericUpDown
    Friend WithEvents numDefaultX As Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As Windows.Forms.Label
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents cmbDefaultScreenPosition As Windows.Forms.ComboBox
    Friend WithEvents chkZoom As Windows.Forms.CheckBox
    Friend WithEvents chkBlockCast As Windows.Forms.CheckBox
    Friend WithEvents chkBlockMovement As Windows.Forms.CheckBox
    Friend WithEvents cmbZoomResolution As Windows.Forms.ComboBox
End Class

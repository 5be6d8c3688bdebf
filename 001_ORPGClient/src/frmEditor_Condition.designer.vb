<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Condition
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkBlocked = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.numOffSetY = New System.Windows.Forms.NumericUpDown()
        Me.numOffsetX = New System.Windows.Forms.NumericUpDown()
        Me.cmbSwitch = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.numHeight = New System.Windows.Forms.NumericUpDown()
        Me.numWidth = New System.Windows.Forms.NumericUpDown()
        Me.numFaceset = New System.Windows.Forms.NumericUpDown()
        Me.cmbMask = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMeetReq = New System.Windows.Forms.TextBox()
        Me.chkCondition = New System.Windows.Forms.CheckedListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.numPosY = New System.Windows.Forms.NumericUpDown()
        Me.numPosX = New System.Windows.Forms.NumericUpDown()
        Me.numTexture = New System.Windows.Forms.NumericUpDown()
        Me.cmbTexture = New System.Windows.Forms.ComboBox()
        Me.picTexture = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtVariableName = New System.Windows.Forms.TextBox()
        Me.btnCancelVariables = New System.Windows.Forms.Button()
        Me.btnSaveVariables = New System.Windows.Forms.Button()
        Me.lstVariables = New System.Windows.Forms.ListBox()
        Me.lsvLines = New System.Windows.Forms.ListView()
        Me.line = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.code = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmbToEntity = New System.Windows.Forms.ComboBox()
        Me.chkActions = New System.Windows.Forms.CheckedListBox()
        Me.cmbModifier = New System.Windows.Forms.ComboBox()
        Me.cmbVoid = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numNextLine = New System.Windows.Forms.NumericUpDown()
        Me.btnCancelAction = New System.Windows.Forms.Button()
        Me.lblParameters = New System.Windows.Forms.Label()
        Me.btnSaveAction = New System.Windows.Forms.Button()
        Me.cmbAction = New System.Windows.Forms.ComboBox()
        Me.cmbVarType2 = New System.Windows.Forms.ComboBox()
        Me.txtVarValue1 = New System.Windows.Forms.TextBox()
        Me.cmbVarType1 = New System.Windows.Forms.ComboBox()
        Me.txtVarValue2 = New System.Windows.Forms.TextBox()
        Me.cmbVarType3 = New System.Windows.Forms.ComboBox()
        Me.txtVarValue3 = New System.Windows.Forms.TextBox()
        Me.cmsLines = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmEditLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmBreakPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsVariables = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmChange = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbVarValue1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnClone = New System.Windows.Forms.Button()
        Me.cmbNpc = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numOffSetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numFaceset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPosY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPosX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTexture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTexture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numNextLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsLines.SuspendLayout()
        Me.cmsVariables.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 49)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(234, 420)
        Me.lstIndex.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(249, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Nombre:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(252, 25)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(351, 20)
        Me.txtName.TabIndex = 28
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(158, 475)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 28)
        Me.cmdClose.TabIndex = 65
        Me.cmdClose.Text = "Cerrar"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(12, 475)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(93, 28)
        Me.cmdSave.TabIndex = 64
        Me.cmdSave.Text = "Guardar"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkBlocked)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.numOffSetY)
        Me.GroupBox1.Controls.Add(Me.numOffsetX)
        Me.GroupBox1.Controls.Add(Me.cmbSwitch)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.numHeight)
        Me.GroupBox1.Controls.Add(Me.numWidth)
        Me.GroupBox1.Controls.Add(Me.numFaceset)
        Me.GroupBox1.Controls.Add(Me.cmbMask)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtMeetReq)
        Me.GroupBox1.Controls.Add(Me.chkCondition)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.numPosY)
        Me.GroupBox1.Controls.Add(Me.numPosX)
        Me.GroupBox1.Controls.Add(Me.numTexture)
        Me.GroupBox1.Controls.Add(Me.cmbTexture)
        Me.GroupBox1.Controls.Add(Me.picTexture)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtVariableName)
        Me.GroupBox1.Controls.Add(Me.btnCancelVariables)
        Me.GroupBox1.Controls.Add(Me.btnSaveVariables)
        Me.GroupBox1.Controls.Add(Me.lstVariables)
        Me.GroupBox1.Controls.Add(Me.lsvLines)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(252, 51)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(925, 581)
        Me.GroupBox1.TabIndex = 67
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Coding"
        '
        'chkBlocked
        '
        Me.chkBlocked.AutoSize = True
        Me.chkBlocked.Location = New System.Drawing.Point(817, 183)
        Me.chkBlocked.Name = "chkBlocked"
        Me.chkBlocked.Size = New System.Drawing.Size(83, 17)
        Me.chkBlocked.TabIndex = 101
        Me.chkBlocked.Text = "Bloqueado?"
        Me.chkBlocked.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(817, 122)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 100
        Me.Label9.Text = "Offset Y"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(817, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 13)
        Me.Label10.TabIndex = 99
        Me.Label10.Text = "Offset X"
        '
        'numOffSetY
        '
        Me.numOffSetY.Location = New System.Drawing.Point(820, 143)
        Me.numOffSetY.Minimum = New Decimal(New Integer() {640, 0, 0, -2147483648})
        Me.numOffSetY.Name = "numOffSetY"
        Me.numOffSetY.Size = New System.Drawing.Size(95, 20)
        Me.numOffSetY.TabIndex = 98
        '
        'numOffsetX
        '
        Me.numOffsetX.Location = New System.Drawing.Point(820, 93)
        Me.numOffsetX.Minimum = New Decimal(New Integer() {1024, 0, 0, -2147483648})
        Me.numOffsetX.Name = "numOffsetX"
        Me.numOffsetX.Size = New System.Drawing.Size(95, 20)
        Me.numOffsetX.TabIndex = 97
        '
        'cmbSwitch
        '
        Me.cmbSwitch.AutoCompleteCustomSource.AddRange(New String() {"Sprites", "Resources"})
        Me.cmbSwitch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSwitch.FormattingEnabled = True
        Me.cmbSwitch.Items.AddRange(New Object() {"Below", "Normal", "Upper"})
        Me.cmbSwitch.Location = New System.Drawing.Point(777, 272)
        Me.cmbSwitch.Name = "cmbSwitch"
        Me.cmbSwitch.Size = New System.Drawing.Size(132, 21)
        Me.cmbSwitch.TabIndex = 96
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(679, 143)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 95
        Me.Label7.Text = "Height:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(679, 122)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.TabIndex = 94
        Me.Label8.Text = "Width:"
        '
        'numHeight
        '
        Me.numHeight.Location = New System.Drawing.Point(739, 140)
        Me.numHeight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numHeight.Minimum = New Decimal(New Integer() {640, 0, 0, -2147483648})
        Me.numHeight.Name = "numHeight"
        Me.numHeight.Size = New System.Drawing.Size(72, 20)
        Me.numHeight.TabIndex = 93
        '
        'numWidth
        '
        Me.numWidth.Location = New System.Drawing.Point(739, 119)
        Me.numWidth.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numWidth.Minimum = New Decimal(New Integer() {1024, 0, 0, -2147483648})
        Me.numWidth.Name = "numWidth"
        Me.numWidth.Size = New System.Drawing.Size(72, 20)
        Me.numWidth.TabIndex = 92
        '
        'numFaceset
        '
        Me.numFaceset.Location = New System.Drawing.Point(679, 180)
        Me.numFaceset.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numFaceset.Name = "numFaceset"
        Me.numFaceset.Size = New System.Drawing.Size(132, 20)
        Me.numFaceset.TabIndex = 91
        '
        'cmbMask
        '
        Me.cmbMask.AutoCompleteCustomSource.AddRange(New String() {"Sprites", "Resources"})
        Me.cmbMask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMask.FormattingEnabled = True
        Me.cmbMask.Items.AddRange(New Object() {"Below", "Normal", "Upper"})
        Me.cmbMask.Location = New System.Drawing.Point(777, 245)
        Me.cmbMask.Name = "cmbMask"
        Me.cmbMask.Size = New System.Drawing.Size(132, 21)
        Me.cmbMask.TabIndex = 90
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(774, 203)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 13)
        Me.Label6.TabIndex = 89
        Me.Label6.Text = "Req Msg:"
        '
        'txtMeetReq
        '
        Me.txtMeetReq.Location = New System.Drawing.Point(777, 219)
        Me.txtMeetReq.Name = "txtMeetReq"
        Me.txtMeetReq.Size = New System.Drawing.Size(132, 20)
        Me.txtMeetReq.TabIndex = 68
        '
        'chkCondition
        '
        Me.chkCondition.FormattingEnabled = True
        Me.chkCondition.Items.AddRange(New Object() {"Show Name", "On Join"})
        Me.chkCondition.Location = New System.Drawing.Point(777, 308)
        Me.chkCondition.Name = "chkCondition"
        Me.chkCondition.Size = New System.Drawing.Size(91, 94)
        Me.chkCondition.TabIndex = 88
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(679, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 87
        Me.Label5.Text = "Position Y ["
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(679, 75)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 86
        Me.Label4.Text = "Position X ["
        '
        'numPosY
        '
        Me.numPosY.Location = New System.Drawing.Point(739, 93)
        Me.numPosY.Minimum = New Decimal(New Integer() {640, 0, 0, -2147483648})
        Me.numPosY.Name = "numPosY"
        Me.numPosY.Size = New System.Drawing.Size(72, 20)
        Me.numPosY.TabIndex = 85
        '
        'numPosX
        '
        Me.numPosX.Location = New System.Drawing.Point(739, 72)
        Me.numPosX.Minimum = New Decimal(New Integer() {1024, 0, 0, -2147483648})
        Me.numPosX.Name = "numPosX"
        Me.numPosX.Size = New System.Drawing.Size(72, 20)
        Me.numPosX.TabIndex = 84
        '
        'numTexture
        '
        Me.numTexture.Location = New System.Drawing.Point(679, 46)
        Me.numTexture.Name = "numTexture"
        Me.numTexture.Size = New System.Drawing.Size(236, 20)
        Me.numTexture.TabIndex = 83
        '
        'cmbTexture
        '
        Me.cmbTexture.AutoCompleteCustomSource.AddRange(New String() {"Sprites", "Resources"})
        Me.cmbTexture.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTexture.FormattingEnabled = True
        Me.cmbTexture.Items.AddRange(New Object() {"Characters", "Resources", "Misc"})
        Me.cmbTexture.Location = New System.Drawing.Point(679, 19)
        Me.cmbTexture.Name = "cmbTexture"
        Me.cmbTexture.Size = New System.Drawing.Size(236, 21)
        Me.cmbTexture.TabIndex = 82
        '
        'picTexture
        '
        Me.picTexture.BackColor = System.Drawing.Color.Black
        Me.picTexture.Location = New System.Drawing.Point(577, 19)
        Me.picTexture.Name = "picTexture"
        Me.picTexture.Size = New System.Drawing.Size(96, 181)
        Me.picTexture.TabIndex = 68
        Me.picTexture.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(574, 203)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 81
        Me.Label3.Text = "Nombre:"
        '
        'txtVariableName
        '
        Me.txtVariableName.Location = New System.Drawing.Point(577, 219)
        Me.txtVariableName.Name = "txtVariableName"
        Me.txtVariableName.Size = New System.Drawing.Size(180, 20)
        Me.txtVariableName.TabIndex = 68
        '
        'btnCancelVariables
        '
        Me.btnCancelVariables.Location = New System.Drawing.Point(577, 372)
        Me.btnCancelVariables.Name = "btnCancelVariables"
        Me.btnCancelVariables.Size = New System.Drawing.Size(90, 30)
        Me.btnCancelVariables.TabIndex = 80
        Me.btnCancelVariables.Text = "Cancel"
        Me.btnCancelVariables.UseVisualStyleBackColor = True
        '
        'btnSaveVariables
        '
        Me.btnSaveVariables.Location = New System.Drawing.Point(668, 372)
        Me.btnSaveVariables.Name = "btnSaveVariables"
        Me.btnSaveVariables.Size = New System.Drawing.Size(89, 30)
        Me.btnSaveVariables.TabIndex = 79
        Me.btnSaveVariables.Text = "Save"
        Me.btnSaveVariables.UseVisualStyleBackColor = True
        '
        'lstVariables
        '
        Me.lstVariables.FormattingEnabled = True
        Me.lstVariables.Location = New System.Drawing.Point(577, 245)
        Me.lstVariables.Name = "lstVariables"
        Me.lstVariables.Size = New System.Drawing.Size(180, 121)
        Me.lstVariables.TabIndex = 68
        '
        'lsvLines
        '
        Me.lsvLines.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lsvLines.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.line, Me.code})
        Me.lsvLines.FullRowSelect = True
        Me.lsvLines.GridLines = True
        Me.lsvLines.HideSelection = False
        Me.lsvLines.Location = New System.Drawing.Point(6, 19)
        Me.lsvLines.MultiSelect = False
        Me.lsvLines.Name = "lsvLines"
        Me.lsvLines.Size = New System.Drawing.Size(565, 383)
        Me.lsvLines.TabIndex = 77
        Me.lsvLines.UseCompatibleStateImageBehavior = False
        Me.lsvLines.View = System.Windows.Forms.View.Details
        '
        'line
        '
        Me.line.Text = "Line"
        Me.line.Width = 32
        '
        'code
        '
        Me.code.Text = "Code"
        Me.code.Width = 439
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.cmbToEntity)
        Me.GroupBox2.Controls.Add(Me.chkActions)
        Me.GroupBox2.Controls.Add(Me.cmbModifier)
        Me.GroupBox2.Controls.Add(Me.cmbVoid)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.numNextLine)
        Me.GroupBox2.Controls.Add(Me.btnCancelAction)
        Me.GroupBox2.Controls.Add(Me.lblParameters)
        Me.GroupBox2.Controls.Add(Me.btnSaveAction)
        Me.GroupBox2.Controls.Add(Me.cmbAction)
        Me.GroupBox2.Controls.Add(Me.cmbVarType2)
        Me.GroupBox2.Controls.Add(Me.txtVarValue1)
        Me.GroupBox2.Controls.Add(Me.cmbVarType1)
        Me.GroupBox2.Controls.Add(Me.txtVarValue2)
        Me.GroupBox2.Controls.Add(Me.cmbVarType3)
        Me.GroupBox2.Controls.Add(Me.txtVarValue3)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 411)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(913, 163)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Line Parameters"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(6, 126)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(147, 20)
        Me.Button3.TabIndex = 78
        Me.Button3.Text = "Save"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(6, 100)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(147, 20)
        Me.Button2.TabIndex = 77
        Me.Button2.Text = "Save"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 74)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(147, 20)
        Me.Button1.TabIndex = 76
        Me.Button1.Text = "Save"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cmbToEntity
        '
        Me.cmbToEntity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToEntity.FormattingEnabled = True
        Me.cmbToEntity.Items.AddRange(New Object() {"ME", "PARTY", "MAP", "GLOBAL", "SERVER"})
        Me.cmbToEntity.Location = New System.Drawing.Point(287, 19)
        Me.cmbToEntity.Name = "cmbToEntity"
        Me.cmbToEntity.Size = New System.Drawing.Size(58, 21)
        Me.cmbToEntity.TabIndex = 75
        '
        'chkActions
        '
        Me.chkActions.FormattingEnabled = True
        Me.chkActions.Items.AddRange(New Object() {"Or", "And", "Else", "End Code", "is Choice?"})
        Me.chkActions.Location = New System.Drawing.Point(351, 19)
        Me.chkActions.Name = "chkActions"
        Me.chkActions.Size = New System.Drawing.Size(79, 94)
        Me.chkActions.TabIndex = 74
        '
        'cmbModifier
        '
        Me.cmbModifier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModifier.FormattingEnabled = True
        Me.cmbModifier.Items.AddRange(New Object() {"=", "<", ">", "<>"})
        Me.cmbModifier.Location = New System.Drawing.Point(287, 46)
        Me.cmbModifier.Name = "cmbModifier"
        Me.cmbModifier.Size = New System.Drawing.Size(58, 21)
        Me.cmbModifier.TabIndex = 29
        '
        'cmbVoid
        '
        Me.cmbVoid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVoid.FormattingEnabled = True
        Me.cmbVoid.Items.AddRange(New Object() {"NONE", "CONDITION", "ACTION", "REPEAT", "CHOICE", "CONTINUE", "TAG"})
        Me.cmbVoid.Location = New System.Drawing.Point(6, 19)
        Me.cmbVoid.Name = "cmbVoid"
        Me.cmbVoid.Size = New System.Drawing.Size(275, 21)
        Me.cmbVoid.TabIndex = 28
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(436, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Go to Line #"
        '
        'numNextLine
        '
        Me.numNextLine.Location = New System.Drawing.Point(436, 91)
        Me.numNextLine.Name = "numNextLine"
        Me.numNextLine.Size = New System.Drawing.Size(79, 20)
        Me.numNextLine.TabIndex = 24
        '
        'btnCancelAction
        '
        Me.btnCancelAction.Location = New System.Drawing.Point(436, 116)
        Me.btnCancelAction.Name = "btnCancelAction"
        Me.btnCancelAction.Size = New System.Drawing.Size(79, 30)
        Me.btnCancelAction.TabIndex = 22
        Me.btnCancelAction.Text = "Cancel"
        Me.btnCancelAction.UseVisualStyleBackColor = True
        '
        'lblParameters
        '
        Me.lblParameters.AutoSize = True
        Me.lblParameters.BackColor = System.Drawing.Color.Transparent
        Me.lblParameters.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParameters.Location = New System.Drawing.Point(521, 19)
        Me.lblParameters.Name = "lblParameters"
        Me.lblParameters.Size = New System.Drawing.Size(70, 13)
        Me.lblParameters.TabIndex = 21
        Me.lblParameters.Text = "Parameters"
        '
        'btnSaveAction
        '
        Me.btnSaveAction.Location = New System.Drawing.Point(351, 116)
        Me.btnSaveAction.Name = "btnSaveAction"
        Me.btnSaveAction.Size = New System.Drawing.Size(79, 30)
        Me.btnSaveAction.TabIndex = 21
        Me.btnSaveAction.Text = "Save"
        Me.btnSaveAction.UseVisualStyleBackColor = True
        '
        'cmbAction
        '
        Me.cmbAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAction.FormattingEnabled = True
        Me.cmbAction.Items.AddRange(New Object() {"NONE"})
        Me.cmbAction.Location = New System.Drawing.Point(6, 46)
        Me.cmbAction.Name = "cmbAction"
        Me.cmbAction.Size = New System.Drawing.Size(275, 21)
        Me.cmbAction.TabIndex = 20
        '
        'cmbVarType2
        '
        Me.cmbVarType2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVarType2.FormattingEnabled = True
        Me.cmbVarType2.Items.AddRange(New Object() {"NONE", "INT", "STR", "BOL", "VEC", "CON"})
        Me.cmbVarType2.Location = New System.Drawing.Point(287, 99)
        Me.cmbVarType2.Name = "cmbVarType2"
        Me.cmbVarType2.Size = New System.Drawing.Size(58, 21)
        Me.cmbVarType2.TabIndex = 15
        '
        'txtVarValue1
        '
        Me.txtVarValue1.Location = New System.Drawing.Point(159, 74)
        Me.txtVarValue1.Name = "txtVarValue1"
        Me.txtVarValue1.Size = New System.Drawing.Size(122, 20)
        Me.txtVarValue1.TabIndex = 19
        '
        'cmbVarType1
        '
        Me.cmbVarType1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbVarType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVarType1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbVarType1.FormattingEnabled = True
        Me.cmbVarType1.Items.AddRange(New Object() {"NONE", "INT", "STR", "BOL", "VEC", "CON"})
        Me.cmbVarType1.Location = New System.Drawing.Point(287, 72)
        Me.cmbVarType1.Name = "cmbVarType1"
        Me.cmbVarType1.Size = New System.Drawing.Size(58, 21)
        Me.cmbVarType1.TabIndex = 14
        '
        'txtVarValue2
        '
        Me.txtVarValue2.Location = New System.Drawing.Point(159, 100)
        Me.txtVarValue2.Name = "txtVarValue2"
        Me.txtVarValue2.Size = New System.Drawing.Size(122, 20)
        Me.txtVarValue2.TabIndex = 18
        '
        'cmbVarType3
        '
        Me.cmbVarType3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVarType3.FormattingEnabled = True
        Me.cmbVarType3.Items.AddRange(New Object() {"NONE", "INT", "STR", "BOL", "VEC", "CON"})
        Me.cmbVarType3.Location = New System.Drawing.Point(287, 125)
        Me.cmbVarType3.Name = "cmbVarType3"
        Me.cmbVarType3.Size = New System.Drawing.Size(58, 21)
        Me.cmbVarType3.TabIndex = 16
        '
        'txtVarValue3
        '
        Me.txtVarValue3.Location = New System.Drawing.Point(159, 126)
        Me.txtVarValue3.Name = "txtVarValue3"
        Me.txtVarValue3.Size = New System.Drawing.Size(122, 20)
        Me.txtVarValue3.TabIndex = 17
        '
        'cmsLines
        '
        Me.cmsLines.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.tsmEditLine, Me.DeleteToolStripMenuItem, Me.tsmBreakPoint, Me.tsmMove, Me.tsmCopy})
        Me.cmsLines.Name = "ContextMenuStrip1"
        Me.cmsLines.Size = New System.Drawing.Size(132, 136)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'tsmEditLine
        '
        Me.tsmEditLine.Name = "tsmEditLine"
        Me.tsmEditLine.Size = New System.Drawing.Size(131, 22)
        Me.tsmEditLine.Text = "Edit"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'tsmBreakPoint
        '
        Me.tsmBreakPoint.Name = "tsmBreakPoint"
        Me.tsmBreakPoint.Size = New System.Drawing.Size(131, 22)
        Me.tsmBreakPoint.Text = "BreakPoint"
        '
        'tsmMove
        '
        Me.tsmMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmMoveUp, Me.tsmMoveDown})
        Me.tsmMove.Name = "tsmMove"
        Me.tsmMove.Size = New System.Drawing.Size(131, 22)
        Me.tsmMove.Text = "Move"
        '
        'tsmMoveUp
        '
        Me.tsmMoveUp.Name = "tsmMoveUp"
        Me.tsmMoveUp.Size = New System.Drawing.Size(105, 22)
        Me.tsmMoveUp.Text = "Up"
        '
        'tsmMoveDown
        '
        Me.tsmMoveDown.Name = "tsmMoveDown"
        Me.tsmMoveDown.Size = New System.Drawing.Size(105, 22)
        Me.tsmMoveDown.Text = "Down"
        '
        'tsmCopy
        '
        Me.tsmCopy.Name = "tsmCopy"
        Me.tsmCopy.Size = New System.Drawing.Size(131, 22)
        Me.tsmCopy.Text = "Copy"
        '
        'cmsVariables
        '
        Me.cmsVariables.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmChange})
        Me.cmsVariables.Name = "ContextMenuStrip1"
        Me.cmsVariables.Size = New System.Drawing.Size(116, 26)
        '
        'tsmChange
        '
        Me.tsmChange.Name = "tsmChange"
        Me.tsmChange.Size = New System.Drawing.Size(115, 22)
        Me.tsmChange.Text = "Change"
        '
        'cmbVarValue1
        '
        Me.cmbVarValue1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbVarValue1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVarValue1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbVarValue1.FormattingEnabled = True
        Me.cmbVarValue1.Items.AddRange(New Object() {"NONE", "INT", "STR", "BOL", "VEC", "CON"})
        Me.cmbVarValue1.Location = New System.Drawing.Point(6, 19)
        Me.cmbVarValue1.Name = "cmbVarValue1"
        Me.cmbVarValue1.Size = New System.Drawing.Size(222, 21)
        Me.cmbVarValue1.TabIndex = 68
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbVarValue1)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 509)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(234, 47)
        Me.GroupBox3.TabIndex = 69
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox3"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(12, 26)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(234, 20)
        Me.txtSearch.TabIndex = 70
        '
        'btnClone
        '
        Me.btnClone.Location = New System.Drawing.Point(12, 562)
        Me.btnClone.Name = "btnClone"
        Me.btnClone.Size = New System.Drawing.Size(234, 28)
        Me.btnClone.TabIndex = 71
        Me.btnClone.Text = "Clonar Página"
        Me.btnClone.UseVisualStyleBackColor = True
        '
        'cmbNpc
        '
        Me.cmbNpc.AutoCompleteCustomSource.AddRange(New String() {"Sprites", "Resources"})
        Me.cmbNpc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNpc.FormattingEnabled = True
        Me.cmbNpc.Items.AddRange(New Object() {"Characters", "Resources", "Misc"})
        Me.cmbNpc.Location = New System.Drawing.Point(609, 24)
        Me.cmbNpc.Name = "cmbNpc"
        Me.cmbNpc.Size = New System.Drawing.Size(236, 21)
        Me.cmbNpc.TabIndex = 83
        '
        'frmEditor_Condition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1188, 646)
        Me.Controls.Add(Me.cmbNpc)
        Me.Controls.Add(Me.btnClone)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lstIndex)
        Me.Name = "frmEditor_Condition"
        Me.Text = "frmEditor_Conditions"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numOffSetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numFaceset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPosY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPosX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTexture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTexture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numNextLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsLines.ResumeLayout(False)
        Me.cmsVariables.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIndex As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numNextLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnCancelAction As System.Windows.Forms.Button
    Friend WithEvents lblParameters As System.Windows.Forms.Label
    Friend WithEvents btnSaveAction As System.Windows.Forms.Button
    Friend WithEvents cmbAction As System.Windows.Forms.ComboBox
    Friend WithEvents cmbVarType2 As System.Windows.Forms.ComboBox
    Friend WithEvents txtVarValue1 As System.Windows.Forms.TextBox
    Friend WithEvents cmbVarType1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtVarValue2 As System.Windows.Forms.TextBox
    Friend WithEvents cmbVarType3 As System.Windows.Forms.ComboBox
    Friend WithEvents txtVarValue3 As System.Windows.Forms.TextBox
    Friend WithEvents cmbVoid As System.Windows.Forms.ComboBox
    Friend WithEvents cmbModifier As System.Windows.Forms.ComboBox
    Friend WithEvents chkActions As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmbToEntity As System.Windows.Forms.ComboBox
    Friend WithEvents lsvLines As System.Windows.Forms.ListView
    Friend WithEvents line As System.Windows.Forms.ColumnHeader
    Friend WithEvents code As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmsLines As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmEditLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstVariables As System.Windows.Forms.ListBox
    Friend WithEvents btnCancelVariables As System.Windows.Forms.Button
    Friend WithEvents btnSaveVariables As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtVariableName As System.Windows.Forms.TextBox
    Friend WithEvents cmsVariables As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmChange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picTexture As System.Windows.Forms.PictureBox
    Friend WithEvents numTexture As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbTexture As System.Windows.Forms.ComboBox
    Friend WithEvents tsmBreakPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numPosY As System.Windows.Forms.NumericUpDown
    Friend WithEvents numPosX As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkCondition As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMeetReq As System.Windows.Forms.TextBox
    Friend WithEvents tsmCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbMask As System.Windows.Forms.ComboBox
    Friend WithEvents cmbVarValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents numFaceset As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents numHeight As NumericUpDown
    Friend WithEvents numWidth As NumericUpDown
    Friend WithEvents cmbSwitch As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents numOffSetY As NumericUpDown
    Friend WithEvents numOffsetX As NumericUpDown
    Friend WithEvents chkBlocked As CheckBox
    Friend WithEvents btnClone As Button
    Friend WithEvents cmbNpc As ComboBox
End Class

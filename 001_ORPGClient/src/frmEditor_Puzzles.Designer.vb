<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Puzzles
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
        Me.cmbMap = New System.Windows.Forms.ComboBox()
        Me.numSwitchImage = New System.Windows.Forms.NumericUpDown()
        Me.numSwitchPosX = New System.Windows.Forms.NumericUpDown()
        Me.numSwitchPosY = New System.Windows.Forms.NumericUpDown()
        Me.numPointX = New System.Windows.Forms.NumericUpDown()
        Me.numPointY = New System.Windows.Forms.NumericUpDown()
        Me.numSizeX = New System.Windows.Forms.NumericUpDown()
        Me.numSizeY = New System.Windows.Forms.NumericUpDown()
        Me.cmbPosX = New System.Windows.Forms.ComboBox()
        Me.cmbPosY = New System.Windows.Forms.ComboBox()
        Me.numCubeImage = New System.Windows.Forms.NumericUpDown()
        Me.chkCubeBlock = New System.Windows.Forms.CheckBox()
        Me.chkCubeMove = New System.Windows.Forms.CheckBox()
        Me.chkCubeKey = New System.Windows.Forms.CheckBox()
        Me.cmbSwitch = New System.Windows.Forms.ComboBox()
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.numSwitchImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSwitchPosX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSwitchPosY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPointX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPointY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSizeX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSizeY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCubeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(200, 420)
        Me.lstIndex.TabIndex = 0
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(220, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(200, 20)
        Me.txtName.TabIndex = 1
        '
        'cmbMap
        '
        Me.cmbMap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMap.FormattingEnabled = True
        Me.cmbMap.Location = New System.Drawing.Point(220, 38)
        Me.cmbMap.Name = "cmbMap"
        Me.cmbMap.Size = New System.Drawing.Size(200, 21)
        Me.cmbMap.TabIndex = 2
        '
        'numSwitchImage
        '
        Me.numSwitchImage.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numSwitchImage.Location = New System.Drawing.Point(220, 65)
        Me.numSwitchImage.Name = "numSwitchImage"
        Me.numSwitchImage.Size = New System.Drawing.Size(200, 20)
        Me.numSwitchImage.TabIndex = 3
        '
        'numSwitchPosX
        '
        Me.numSwitchPosX.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numSwitchPosX.Location = New System.Drawing.Point(220, 91)
        Me.numSwitchPosX.Name = "numSwitchPosX"
        Me.numSwitchPosX.Size = New System.Drawing.Size(200, 20)
        Me.numSwitchPosX.TabIndex = 4
        '
        'numSwitchPosY
        '
        Me.numSwitchPosY.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numSwitchPosY.Location = New System.Drawing.Point(220, 117)
        Me.numSwitchPosY.Name = "numSwitchPosY"
        Me.numSwitchPosY.Size = New System.Drawing.Size(200, 20)
        Me.numSwitchPosY.TabIndex = 5
        '
        'numPointX
        '
        Me.numPointX.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numPointX.Location = New System.Drawing.Point(220, 143)
        Me.numPointX.Name = "numPointX"
        Me.numPointX.Size = New System.Drawing.Size(200, 20)
        Me.numPointX.TabIndex = 6
        '
        'numPointY
        '
        Me.numPointY.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numPointY.Location = New System.Drawing.Point(220, 169)
        Me.numPointY.Name = "numPointY"
        Me.numPointY.Size = New System.Drawing.Size(200, 20)
        Me.numPointY.TabIndex = 7
        '
        'numSizeX
        '
        Me.numSizeX.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.numSizeX.Location = New System.Drawing.Point(220, 195)
        Me.numSizeX.Name = "numSizeX"
        Me.numSizeX.Size = New System.Drawing.Size(200, 20)
        Me.numSizeX.TabIndex = 8
        '
        'numSizeY
        '
        Me.numSizeY.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.numSizeY.Location = New System.Drawing.Point(220, 221)
        Me.numSizeY.Name = "numSizeY"
        Me.numSizeY.Size = New System.Drawing.Size(200, 20)
        Me.numSizeY.TabIndex = 9
        '
        'cmbPosX
        '
        Me.cmbPosX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPosX.FormattingEnabled = True
        Me.cmbPosX.Location = New System.Drawing.Point(220, 247)
        Me.cmbPosX.Name = "cmbPosX"
        Me.cmbPosX.Size = New System.Drawing.Size(200, 21)
        Me.cmbPosX.TabIndex = 10
        '
        'cmbPosY
        '
        Me.cmbPosY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPosY.FormattingEnabled = True
        Me.cmbPosY.Location = New System.Drawing.Point(220, 274)
        Me.cmbPosY.Name = "cmbPosY"
        Me.cmbPosY.Size = New System.Drawing.Size(200, 21)
        Me.cmbPosY.TabIndex = 11
        '
        'numCubeImage
        '
        Me.numCubeImage.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numCubeImage.Location = New System.Drawing.Point(220, 301)
        Me.numCubeImage.Name = "numCubeImage"
        Me.numCubeImage.Size = New System.Drawing.Size(200, 20)
        Me.numCubeImage.TabIndex = 12
        '
        'chkCubeBlock
        '
        Me.chkCubeBlock.AutoSize = True
        Me.chkCubeBlock.Text = "Block"
        Me.chkCubeBlock.UseVisualStyleBackColor = True
        Me.chkCubeBlock.Location = New System.Drawing.Point(220, 327)
        Me.chkCubeBlock.Name = "chkCubeBlock"
        Me.chkCubeBlock.Size = New System.Drawing.Size(200, 17)
        Me.chkCubeBlock.TabIndex = 13
        '
        'chkCubeMove
        '
        Me.chkCubeMove.AutoSize = True
        Me.chkCubeMove.Text = "Move"
        Me.chkCubeMove.UseVisualStyleBackColor = True
        Me.chkCubeMove.Location = New System.Drawing.Point(220, 350)
        Me.chkCubeMove.Name = "chkCubeMove"
        Me.chkCubeMove.Size = New System.Drawing.Size(200, 17)
        Me.chkCubeMove.TabIndex = 14
        '
        'chkCubeKey
        '
        Me.chkCubeKey.AutoSize = True
        Me.chkCubeKey.Text = "Key"
        Me.chkCubeKey.UseVisualStyleBackColor = True
        Me.chkCubeKey.Location = New System.Drawing.Point(220, 373)
        Me.chkCubeKey.Name = "chkCubeKey"
        Me.chkCubeKey.Size = New System.Drawing.Size(200, 17)
        Me.chkCubeKey.TabIndex = 15
        '
        'cmbSwitch
        '
        Me.cmbSwitch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSwitch.FormattingEnabled = True
        Me.cmbSwitch.Items.AddRange(New Object() {"None", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbSwitch.Location = New System.Drawing.Point(220, 396)
        Me.cmbSwitch.Name = "cmbSwitch"
        Me.cmbSwitch.Size = New System.Drawing.Size(200, 21)
        Me.cmbSwitch.TabIndex = 16
        '
        'picBox
        '
        Me.picBox.BackColor = System.Drawing.Color.Black
        Me.picBox.TabStop = False
        Me.picBox.Location = New System.Drawing.Point(428, 12)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(320, 320)
        Me.picBox.TabIndex = 17
        '
        'cmdSave
        '
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        Me.cmdSave.Location = New System.Drawing.Point(428, 392)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(156, 40)
        Me.cmdSave.TabIndex = 18
        '
        'cmdClose
        '
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        Me.cmdClose.Location = New System.Drawing.Point(592, 392)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(156, 40)
        Me.cmdClose.TabIndex = 19
        '
        'frmEditor_Puzzles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 444)
        Me.Controls.Add(Me.lstIndex)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmbMap)
        Me.Controls.Add(Me.numSwitchImage)
        Me.Controls.Add(Me.numSwitchPosX)
        Me.Controls.Add(Me.numSwitchPosY)
        Me.Controls.Add(Me.numPointX)
        Me.Controls.Add(Me.numPointY)
        Me.Controls.Add(Me.numSizeX)
        Me.Controls.Add(Me.numSizeY)
        Me.Controls.Add(Me.cmbPosX)
        Me.Controls.Add(Me.cmbPosY)
        Me.Controls.Add(Me.numCubeImage)
        Me.Controls.Add(Me.chkCubeBlock)
        Me.Controls.Add(Me.chkCubeMove)
        Me.Controls.Add(Me.chkCubeKey)
        Me.Controls.Add(Me.cmbSwitch)
        Me.Controls.Add(Me.picBox)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmEditor_Puzzles"
        Me.Text = "frmEditor_Puzzles"
        CType(Me.numSwitchImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSwitchPosX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSwitchPosY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPointX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPointY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSizeX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSizeY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCubeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents cmbMap As ComboBox
    Friend WithEvents numSwitchImage As NumericUpDown
    Friend WithEvents numSwitchPosX As NumericUpDown
    Friend WithEvents numSwitchPosY As NumericUpDown
    Friend WithEvents numPointX As NumericUpDown
    Friend WithEvents numPointY As NumericUpDown
    Friend WithEvents numSizeX As NumericUpDown
    Friend WithEvents numSizeY As NumericUpDown
    Friend WithEvents cmbPosX As ComboBox
    Friend WithEvents cmbPosY As ComboBox
    Friend WithEvents numCubeImage As NumericUpDown
    Friend WithEvents chkCubeBlock As CheckBox
    Friend WithEvents chkCubeMove As CheckBox
    Friend WithEvents chkCubeKey As CheckBox
    Friend WithEvents cmbSwitch As ComboBox
    Friend WithEvents picBox As PictureBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
End Class

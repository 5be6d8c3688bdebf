<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_World
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.numFiles = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numColumns = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbSelect = New System.Windows.Forms.ComboBox()
        Me.cmbMap = New System.Windows.Forms.ComboBox()
        Me.btnSet = New System.Windows.Forms.Button()
        Me.numSprite = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.numSizeX = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbStatus = New System.Windows.Forms.ComboBox()
        Me.numSizeY = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.numOffsetY = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.numOffsetX = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.numFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSprite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSizeX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSizeY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.ItemHeight = 17
        Me.lstIndex.Items.AddRange(New Object() {"Empty"})
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(196, 208)
        Me.lstIndex.TabIndex = 107
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(214, 29)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(220, 20)
        Me.txtName.TabIndex = 108
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(211, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 109
        Me.Label1.Text = "Nombre"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(123, 226)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 25)
        Me.btnCancel.TabIndex = 112
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 226)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(85, 25)
        Me.btnSave.TabIndex = 111
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'numFiles
        '
        Me.numFiles.Location = New System.Drawing.Point(214, 118)
        Me.numFiles.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numFiles.Name = "numFiles"
        Me.numFiles.Size = New System.Drawing.Size(103, 20)
        Me.numFiles.TabIndex = 115
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(211, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 13)
        Me.Label2.TabIndex = 114
        Me.Label2.Text = "Files"
        '
        'numColumns
        '
        Me.numColumns.Location = New System.Drawing.Point(331, 118)
        Me.numColumns.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numColumns.Name = "numColumns"
        Me.numColumns.Size = New System.Drawing.Size(103, 20)
        Me.numColumns.TabIndex = 117
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(328, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 116
        Me.Label3.Text = "Column"
        '
        'cmbSelect
        '
        Me.cmbSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelect.FormattingEnabled = True
        Me.cmbSelect.Location = New System.Drawing.Point(214, 144)
        Me.cmbSelect.Name = "cmbSelect"
        Me.cmbSelect.Size = New System.Drawing.Size(220, 21)
        Me.cmbSelect.TabIndex = 119
        '
        'cmbMap
        '
        Me.cmbMap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMap.FormattingEnabled = True
        Me.cmbMap.Items.AddRange(New Object() {"Phisic", "Magic", "Ranged", "Double"})
        Me.cmbMap.Location = New System.Drawing.Point(214, 171)
        Me.cmbMap.Name = "cmbMap"
        Me.cmbMap.Size = New System.Drawing.Size(220, 21)
        Me.cmbMap.TabIndex = 120
        '
        'btnSet
        '
        Me.btnSet.Location = New System.Drawing.Point(440, 118)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(85, 47)
        Me.btnSet.TabIndex = 121
        Me.btnSet.Text = "Set"
        Me.btnSet.UseVisualStyleBackColor = True
        '
        'numSprite
        '
        Me.numSprite.Location = New System.Drawing.Point(214, 70)
        Me.numSprite.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numSprite.Name = "numSprite"
        Me.numSprite.Size = New System.Drawing.Size(103, 20)
        Me.numSprite.TabIndex = 123
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(211, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 122
        Me.Label4.Text = "Sprite"
        '
        'numSizeX
        '
        Me.numSizeX.Location = New System.Drawing.Point(331, 70)
        Me.numSizeX.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numSizeX.Name = "numSizeX"
        Me.numSizeX.Size = New System.Drawing.Size(103, 20)
        Me.numSizeX.TabIndex = 125
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(328, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 13)
        Me.Label5.TabIndex = 124
        Me.Label5.Text = "Size X"
        '
        'cmbStatus
        '
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.FormattingEnabled = True
        Me.cmbStatus.Items.AddRange(New Object() {"Open", "Closed", "Development", "Special"})
        Me.cmbStatus.Location = New System.Drawing.Point(331, 198)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(103, 21)
        Me.cmbStatus.TabIndex = 126
        '
        'numSizeY
        '
        Me.numSizeY.Location = New System.Drawing.Point(440, 70)
        Me.numSizeY.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numSizeY.Name = "numSizeY"
        Me.numSizeY.Size = New System.Drawing.Size(103, 20)
        Me.numSizeY.TabIndex = 128
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(437, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 13)
        Me.Label6.TabIndex = 127
        Me.Label6.Text = "Size Y"
        '
        'numOffsetY
        '
        Me.numOffsetY.Location = New System.Drawing.Point(549, 29)
        Me.numOffsetY.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numOffsetY.Minimum = New Decimal(New Integer() {32767, 0, 0, -2147483648})
        Me.numOffsetY.Name = "numOffsetY"
        Me.numOffsetY.Size = New System.Drawing.Size(103, 20)
        Me.numOffsetY.TabIndex = 132
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(546, 13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 13)
        Me.Label7.TabIndex = 131
        Me.Label7.Text = "Offset Y"
        '
        'numOffsetX
        '
        Me.numOffsetX.Location = New System.Drawing.Point(440, 29)
        Me.numOffsetX.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numOffsetX.Minimum = New Decimal(New Integer() {32767, 0, 0, -2147483648})
        Me.numOffsetX.Name = "numOffsetX"
        Me.numOffsetX.Size = New System.Drawing.Size(103, 20)
        Me.numOffsetX.TabIndex = 130
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(437, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 13)
        Me.Label8.TabIndex = 129
        Me.Label8.Text = "Offset X"
        '
        'frmEditor_World
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(709, 263)
        Me.Controls.Add(Me.numOffsetY)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.numOffsetX)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.numSizeY)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmbStatus)
        Me.Controls.Add(Me.numSizeX)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.numSprite)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.cmbMap)
        Me.Controls.Add(Me.cmbSelect)
        Me.Controls.Add(Me.numColumns)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.numFiles)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstIndex)
        Me.Controls.Add(Me.txtName)
        Me.Name = "frmEditor_World"
        Me.Text = "frmEditor_WorldMap"
        CType(Me.numFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSprite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSizeX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSizeY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIndex As System.Windows.Forms.ListBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents numFiles As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numColumns As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMap As System.Windows.Forms.ComboBox
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents numSprite As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numSizeX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents numSizeY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents numOffsetY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents numOffsetX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class

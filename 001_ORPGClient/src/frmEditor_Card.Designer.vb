<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Card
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
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.scrlNpc = New System.Windows.Forms.HScrollBar()
        Me.lblNpc = New System.Windows.Forms.Label()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.scrlCardSprite = New System.Windows.Forms.HScrollBar()
        Me.lblCardSprite = New System.Windows.Forms.Label()
        Me.scrlCard = New System.Windows.Forms.HScrollBar()
        Me.lblCard = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbIcon = New System.Windows.Forms.ComboBox()
        Me.numOffsetX = New System.Windows.Forms.NumericUpDown()
        Me.numOffsetY = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(180, 420)
        Me.lstIndex.TabIndex = 3
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(207, 29)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(315, 20)
        Me.txtName.TabIndex = 18
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(409, 436)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(120, 28)
        Me.cmdClose.TabIndex = 17
        Me.cmdClose.Text = "Cerrar"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(283, 436)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(120, 28)
        Me.cmdSave.TabIndex = 16
        Me.cmdSave.Text = "Guardar"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'scrlNpc
        '
        Me.scrlNpc.LargeChange = 1
        Me.scrlNpc.Location = New System.Drawing.Point(207, 132)
        Me.scrlNpc.Maximum = 500
        Me.scrlNpc.Name = "scrlNpc"
        Me.scrlNpc.Size = New System.Drawing.Size(211, 15)
        Me.scrlNpc.TabIndex = 20
        '
        'lblNpc
        '
        Me.lblNpc.AutoSize = True
        Me.lblNpc.Location = New System.Drawing.Point(204, 119)
        Me.lblNpc.Name = "lblNpc"
        Me.lblNpc.Size = New System.Drawing.Size(61, 13)
        Me.lblNpc.TabIndex = 19
        Me.lblNpc.Text = "NPC: None"
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(207, 212)
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(315, 85)
        Me.txtDesc.TabIndex = 21
        '
        'scrlCardSprite
        '
        Me.scrlCardSprite.LargeChange = 1
        Me.scrlCardSprite.Location = New System.Drawing.Point(207, 160)
        Me.scrlCardSprite.Maximum = 255
        Me.scrlCardSprite.Name = "scrlCardSprite"
        Me.scrlCardSprite.Size = New System.Drawing.Size(211, 15)
        Me.scrlCardSprite.TabIndex = 23
        '
        'lblCardSprite
        '
        Me.lblCardSprite.AutoSize = True
        Me.lblCardSprite.Location = New System.Drawing.Point(204, 147)
        Me.lblCardSprite.Name = "lblCardSprite"
        Me.lblCardSprite.Size = New System.Drawing.Size(46, 13)
        Me.lblCardSprite.TabIndex = 22
        Me.lblCardSprite.Text = "Sprite: 0"
        '
        'scrlCard
        '
        Me.scrlCard.LargeChange = 1
        Me.scrlCard.Location = New System.Drawing.Point(207, 189)
        Me.scrlCard.Maximum = 255
        Me.scrlCard.Name = "scrlCard"
        Me.scrlCard.Size = New System.Drawing.Size(211, 15)
        Me.scrlCard.TabIndex = 26
        '
        'lblCard
        '
        Me.lblCard.AutoSize = True
        Me.lblCard.Location = New System.Drawing.Point(204, 176)
        Me.lblCard.Name = "lblCard"
        Me.lblCard.Size = New System.Drawing.Size(41, 13)
        Me.lblCard.TabIndex = 25
        Me.lblCard.Text = "Card: 0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(204, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Nombre:"
        '
        'cmbIcon
        '
        Me.cmbIcon.AutoCompleteCustomSource.AddRange(New String() {"Sprites", "Resources"})
        Me.cmbIcon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIcon.FormattingEnabled = True
        Me.cmbIcon.Items.AddRange(New Object() {"Ninguno", "Tierra", "Fuego", "Luz", "Agua", "Viento", "Hielo", "Sombra"})
        Me.cmbIcon.Location = New System.Drawing.Point(207, 55)
        Me.cmbIcon.Name = "cmbIcon"
        Me.cmbIcon.Size = New System.Drawing.Size(315, 21)
        Me.cmbIcon.TabIndex = 83
        '
        'numOffsetX
        '
        Me.numOffsetX.Location = New System.Drawing.Point(207, 96)
        Me.numOffsetX.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numOffsetX.Minimum = New Decimal(New Integer() {255, 0, 0, -2147483648})
        Me.numOffsetX.Name = "numOffsetX"
        Me.numOffsetX.Size = New System.Drawing.Size(155, 20)
        Me.numOffsetX.TabIndex = 84
        '
        'numOffsetY
        '
        Me.numOffsetY.Location = New System.Drawing.Point(368, 96)
        Me.numOffsetY.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numOffsetY.Minimum = New Decimal(New Integer() {255, 0, 0, -2147483648})
        Me.numOffsetY.Name = "numOffsetY"
        Me.numOffsetY.Size = New System.Drawing.Size(154, 20)
        Me.numOffsetY.TabIndex = 85
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(204, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 86
        Me.Label2.Text = "Offset X"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(365, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 87
        Me.Label3.Text = "Offset Y"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmEditor_Card
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(537, 476)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.numOffsetY)
        Me.Controls.Add(Me.numOffsetX)
        Me.Controls.Add(Me.cmbIcon)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.scrlCard)
        Me.Controls.Add(Me.lblCard)
        Me.Controls.Add(Me.scrlCardSprite)
        Me.Controls.Add(Me.lblCardSprite)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.scrlNpc)
        Me.Controls.Add(Me.lblNpc)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lstIndex)
        Me.Name = "frmEditor_Card"
        Me.Text = "frmEditor_MonsterCards"
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstIndex As ListBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdSave As Button
    Friend WithEvents scrlNpc As HScrollBar
    Friend WithEvents lblNpc As Label
    Friend WithEvents txtDesc As TextBox
    Friend WithEvents scrlCardSprite As HScrollBar
    Friend WithEvents lblCardSprite As Label
    Friend WithEvents scrlCard As HScrollBar
    Friend WithEvents lblCard As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbIcon As ComboBox
    Friend WithEvents numOffsetX As NumericUpDown
    Friend WithEvents numOffsetY As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
End Class

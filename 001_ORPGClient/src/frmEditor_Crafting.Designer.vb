<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Crafting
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
        Me.fraCrafting = New System.Windows.Forms.GroupBox()
        Me.cmbItemReq = New System.Windows.Forms.ComboBox()
        Me.lblitemVal = New System.Windows.Forms.Label()
        Me.scrlItemVal = New System.Windows.Forms.HScrollBar()
        Me.lblItemReq = New System.Windows.Forms.Label()
        Me.scrlCrafting = New System.Windows.Forms.HScrollBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbItemReward = New System.Windows.Forms.ComboBox()
        Me.lblRewardVal = New System.Windows.Forms.Label()
        Me.scrlRewardVal = New System.Windows.Forms.HScrollBar()
        Me.fraCrafting.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(180, 342)
        Me.lstIndex.TabIndex = 4
        '
        'fraCrafting
        '
        Me.fraCrafting.Controls.Add(Me.cmbItemReq)
        Me.fraCrafting.Controls.Add(Me.lblitemVal)
        Me.fraCrafting.Controls.Add(Me.scrlItemVal)
        Me.fraCrafting.Controls.Add(Me.lblItemReq)
        Me.fraCrafting.Controls.Add(Me.scrlCrafting)
        Me.fraCrafting.Location = New System.Drawing.Point(201, 145)
        Me.fraCrafting.Name = "fraCrafting"
        Me.fraCrafting.Size = New System.Drawing.Size(315, 118)
        Me.fraCrafting.TabIndex = 62
        Me.fraCrafting.TabStop = False
        Me.fraCrafting.Text = "Crafting"
        '
        'cmbItemReq
        '
        Me.cmbItemReq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItemReq.FormattingEnabled = True
        Me.cmbItemReq.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbItemReq.Location = New System.Drawing.Point(13, 54)
        Me.cmbItemReq.Name = "cmbItemReq"
        Me.cmbItemReq.Size = New System.Drawing.Size(288, 21)
        Me.cmbItemReq.TabIndex = 77
        '
        'lblitemVal
        '
        Me.lblitemVal.AutoSize = True
        Me.lblitemVal.Location = New System.Drawing.Point(10, 78)
        Me.lblitemVal.Name = "lblitemVal"
        Me.lblitemVal.Size = New System.Drawing.Size(54, 13)
        Me.lblitemVal.TabIndex = 53
        Me.lblitemVal.Text = "ItemVal: 0"
        '
        'scrlItemVal
        '
        Me.scrlItemVal.LargeChange = 1
        Me.scrlItemVal.Location = New System.Drawing.Point(13, 91)
        Me.scrlItemVal.Maximum = 32000
        Me.scrlItemVal.Name = "scrlItemVal"
        Me.scrlItemVal.Size = New System.Drawing.Size(292, 15)
        Me.scrlItemVal.TabIndex = 52
        '
        'lblItemReq
        '
        Me.lblItemReq.AutoSize = True
        Me.lblItemReq.Location = New System.Drawing.Point(11, 38)
        Me.lblItemReq.Name = "lblItemReq"
        Me.lblItemReq.Size = New System.Drawing.Size(53, 13)
        Me.lblItemReq.TabIndex = 51
        Me.lblItemReq.Text = "ItemReq: "
        '
        'scrlCrafting
        '
        Me.scrlCrafting.LargeChange = 1
        Me.scrlCrafting.Location = New System.Drawing.Point(14, 16)
        Me.scrlCrafting.Maximum = 10
        ' Mono raises ValueChanged when Minimum passes Value; .NET moves the value silently.
        RemoveHandler Me.scrlCrafting.ValueChanged, AddressOf scrlCrafting_Scroll
        Me.scrlCrafting.Minimum = 1
        AddHandler Me.scrlCrafting.ValueChanged, AddressOf scrlCrafting_Scroll
        Me.scrlCrafting.Name = "scrlCrafting"
        Me.scrlCrafting.Size = New System.Drawing.Size(211, 15)
        Me.scrlCrafting.TabIndex = 11
        Me.scrlCrafting.Value = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(198, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 64
        Me.Label1.Text = "Nombre:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(201, 28)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(315, 20)
        Me.txtName.TabIndex = 63
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(395, 360)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(120, 28)
        Me.cmdClose.TabIndex = 66
        Me.cmdClose.Text = "Cerrar"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(271, 360)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(120, 28)
        Me.cmdSave.TabIndex = 65
        Me.cmdSave.Text = "Guardar"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(201, 54)
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(315, 85)
        Me.txtDesc.TabIndex = 67
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbItemReward)
        Me.GroupBox1.Controls.Add(Me.lblRewardVal)
        Me.GroupBox1.Controls.Add(Me.scrlRewardVal)
        Me.GroupBox1.Location = New System.Drawing.Point(201, 269)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(314, 85)
        Me.GroupBox1.TabIndex = 68
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rewards"
        '
        'cmbItemReward
        '
        Me.cmbItemReward.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItemReward.FormattingEnabled = True
        Me.cmbItemReward.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        Me.cmbItemReward.Location = New System.Drawing.Point(14, 19)
        Me.cmbItemReward.Name = "cmbItemReward"
        Me.cmbItemReward.Size = New System.Drawing.Size(288, 21)
        Me.cmbItemReward.TabIndex = 78
        '
        'lblRewardVal
        '
        Me.lblRewardVal.AutoSize = True
        Me.lblRewardVal.Location = New System.Drawing.Point(10, 49)
        Me.lblRewardVal.Name = "lblRewardVal"
        Me.lblRewardVal.Size = New System.Drawing.Size(74, 13)
        Me.lblRewardVal.TabIndex = 55
        Me.lblRewardVal.Text = "Reward Val: 0"
        '
        'scrlRewardVal
        '
        Me.scrlRewardVal.LargeChange = 1
        Me.scrlRewardVal.Location = New System.Drawing.Point(9, 62)
        Me.scrlRewardVal.Maximum = 32000
        Me.scrlRewardVal.Name = "scrlRewardVal"
        Me.scrlRewardVal.Size = New System.Drawing.Size(292, 15)
        Me.scrlRewardVal.TabIndex = 54
        '
        'frmEditor_Crafting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(530, 402)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.fraCrafting)
        Me.Controls.Add(Me.lstIndex)
        Me.Name = "frmEditor_Crafting"
        Me.Text = "frmEditor_Crafting"
        Me.fraCrafting.ResumeLayout(False)
        Me.fraCrafting.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstIndex As ListBox
    Friend WithEvents fraCrafting As GroupBox
    Friend WithEvents lblItemReq As Label
    Friend WithEvents scrlCrafting As HScrollBar
    Friend WithEvents Label1 As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents lblitemVal As Label
    Friend WithEvents scrlItemVal As HScrollBar
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdSave As Button
    Friend WithEvents txtDesc As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblRewardVal As Label
    Friend WithEvents scrlRewardVal As HScrollBar
    Friend WithEvents cmbItemReq As ComboBox
    Friend WithEvents cmbItemReward As ComboBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShop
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
        Me.numBuyRate = New System.Windows.Forms.NumericUpDown()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.scrlPic = New System.Windows.Forms.HScrollBar()
        Me.cmbPriceItem = New System.Windows.Forms.ComboBox()
        Me.lstTradeItem = New System.Windows.Forms.ListBox()
        Me.cmbItem = New System.Windows.Forms.ComboBox()
        Me.cmbCostItem = New System.Windows.Forms.ComboBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.numBuyRate, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.txtName.Size = New System.Drawing.Size(260, 20)
        Me.txtName.TabIndex = 1
        '
        'numBuyRate
        '
        Me.numBuyRate.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numBuyRate.Location = New System.Drawing.Point(220, 38)
        Me.numBuyRate.Name = "numBuyRate"
        Me.numBuyRate.Size = New System.Drawing.Size(260, 20)
        Me.numBuyRate.TabIndex = 2
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(220, 64)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(260, 21)
        Me.cmbType.TabIndex = 3
        '
        'scrlPic
        '
        Me.scrlPic.LargeChange = 1
        Me.scrlPic.Maximum = 255
        Me.scrlPic.Location = New System.Drawing.Point(220, 91)
        Me.scrlPic.Name = "scrlPic"
        Me.scrlPic.Size = New System.Drawing.Size(260, 17)
        Me.scrlPic.TabIndex = 4
        '
        'cmbPriceItem
        '
        Me.cmbPriceItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPriceItem.FormattingEnabled = True
        Me.cmbPriceItem.Location = New System.Drawing.Point(220, 114)
        Me.cmbPriceItem.Name = "cmbPriceItem"
        Me.cmbPriceItem.Size = New System.Drawing.Size(260, 21)
        Me.cmbPriceItem.TabIndex = 5
        '
        'lstTradeItem
        '
        Me.lstTradeItem.FormattingEnabled = True
        Me.lstTradeItem.Location = New System.Drawing.Point(220, 141)
        Me.lstTradeItem.Name = "lstTradeItem"
        Me.lstTradeItem.Size = New System.Drawing.Size(400, 199)
        Me.lstTradeItem.TabIndex = 6
        '
        'cmbItem
        '
        Me.cmbItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItem.FormattingEnabled = True
        Me.cmbItem.Location = New System.Drawing.Point(220, 346)
        Me.cmbItem.Name = "cmbItem"
        Me.cmbItem.Size = New System.Drawing.Size(196, 21)
        Me.cmbItem.TabIndex = 7
        '
        'cmbCostItem
        '
        Me.cmbCostItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCostItem.FormattingEnabled = True
        Me.cmbCostItem.Location = New System.Drawing.Point(424, 346)
        Me.cmbCostItem.Name = "cmbCostItem"
        Me.cmbCostItem.Size = New System.Drawing.Size(196, 21)
        Me.cmbCostItem.TabIndex = 8
        '
        'cmdSave
        '
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        Me.cmdSave.Location = New System.Drawing.Point(220, 392)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(196, 40)
        Me.cmdSave.TabIndex = 9
        '
        'cmdClose
        '
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        Me.cmdClose.Location = New System.Drawing.Point(424, 392)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(196, 40)
        Me.cmdClose.TabIndex = 10
        '
        'frmShop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 444)
        Me.Controls.Add(Me.lstIndex)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.numBuyRate)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.scrlPic)
        Me.Controls.Add(Me.cmbPriceItem)
        Me.Controls.Add(Me.lstTradeItem)
        Me.Controls.Add(Me.cmbItem)
        Me.Controls.Add(Me.cmbCostItem)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmShop"
        Me.Text = "frmEditor_Shop"
        CType(Me.numBuyRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents numBuyRate As NumericUpDown
    Friend WithEvents cmbType As ComboBox
    Friend WithEvents scrlPic As HScrollBar
    Friend WithEvents cmbPriceItem As ComboBox
    Friend WithEvents lstTradeItem As ListBox
    Friend WithEvents cmbItem As ComboBox
    Friend WithEvents cmbCostItem As ComboBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
End Class

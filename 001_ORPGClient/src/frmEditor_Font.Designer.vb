<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Font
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
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmbFont = New System.Windows.Forms.ComboBox()
        Me.numFont = New System.Windows.Forms.NumericUpDown()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numFontSprite = New System.Windows.Forms.NumericUpDown()
        Me.numSeparation = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numHeight = New System.Windows.Forms.NumericUpDown()
        Me.lblHeight = New System.Windows.Forms.Label()
        CType(Me.numFont, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numFontSprite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSeparation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.ItemHeight = 17
        Me.lstIndex.Items.AddRange(New Object() {"01 Font"})
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(196, 259)
        Me.lstIndex.TabIndex = 105
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(214, 29)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(220, 20)
        Me.txtName.TabIndex = 106
        '
        'cmbFont
        '
        Me.cmbFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFont.FormattingEnabled = True
        Me.cmbFont.Location = New System.Drawing.Point(214, 55)
        Me.cmbFont.Name = "cmbFont"
        Me.cmbFont.Size = New System.Drawing.Size(220, 21)
        Me.cmbFont.TabIndex = 108
        '
        'numFont
        '
        Me.numFont.Location = New System.Drawing.Point(214, 82)
        Me.numFont.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numFont.Name = "numFont"
        Me.numFont.Size = New System.Drawing.Size(220, 20)
        Me.numFont.TabIndex = 107
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(329, 246)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(105, 25)
        Me.btnCancel.TabIndex = 110
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(214, 246)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(105, 25)
        Me.btnSave.TabIndex = 109
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(211, 109)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 112
        Me.Label1.Text = "Sprite"
        '
        'numFontSprite
        '
        Me.numFontSprite.Location = New System.Drawing.Point(214, 125)
        Me.numFontSprite.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numFontSprite.Name = "numFontSprite"
        Me.numFontSprite.Size = New System.Drawing.Size(220, 20)
        Me.numFontSprite.TabIndex = 113
        '
        'numSeparation
        '
        Me.numSeparation.Location = New System.Drawing.Point(214, 162)
        Me.numSeparation.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numSeparation.Name = "numSeparation"
        Me.numSeparation.Size = New System.Drawing.Size(220, 20)
        Me.numSeparation.TabIndex = 115
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(211, 146)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 114
        Me.Label2.Text = "Separation"
        '
        'numHeight
        '
        Me.numHeight.Location = New System.Drawing.Point(214, 202)
        Me.numHeight.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.numHeight.Name = "numHeight"
        Me.numHeight.Size = New System.Drawing.Size(220, 20)
        Me.numHeight.TabIndex = 117
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(211, 186)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblHeight.TabIndex = 116
        Me.lblHeight.Text = "Height"
        '
        'frmEditor_Font
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 283)
        Me.Controls.Add(Me.numHeight)
        Me.Controls.Add(Me.lblHeight)
        Me.Controls.Add(Me.numSeparation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.numFontSprite)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lstIndex)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmbFont)
        Me.Controls.Add(Me.numFont)
        Me.Name = "frmEditor_Font"
        Me.Text = "frmFont"
        CType(Me.numFont, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numFontSprite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSeparation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstIndex As ListBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents cmbFont As ComboBox
    Friend WithEvents numFont As NumericUpDown
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents numFontSprite As NumericUpDown
    Friend WithEvents numSeparation As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents numHeight As NumericUpDown
    Friend WithEvents lblHeight As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Language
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
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.fraText = New System.Windows.Forms.GroupBox()
        Me.numTutorial = New System.Windows.Forms.NumericUpDown()
        Me.cmbText = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtLanguage = New System.Windows.Forms.TextBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.scrlLanguage = New System.Windows.Forms.HScrollBar()
        Me.fraText.SuspendLayout()
        CType(Me.numTutorial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(12, 297)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(150, 35)
        Me.cmdSave.TabIndex = 73
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(188, 297)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(150, 35)
        Me.cmdClose.TabIndex = 72
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'fraText
        '
        Me.fraText.Controls.Add(Me.numTutorial)
        Me.fraText.Controls.Add(Me.cmbText)
        Me.fraText.Controls.Add(Me.Label1)
        Me.fraText.Controls.Add(Me.txtLanguage)
        Me.fraText.Location = New System.Drawing.Point(9, 50)
        Me.fraText.Name = "fraText"
        Me.fraText.Size = New System.Drawing.Size(332, 241)
        Me.fraText.TabIndex = 71
        Me.fraText.TabStop = False
        Me.fraText.Text = "Text: None"
        '
        'numTutorial
        '
        Me.numTutorial.Location = New System.Drawing.Point(206, 215)
        Me.numTutorial.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numTutorial.Name = "numTutorial"
        Me.numTutorial.Size = New System.Drawing.Size(120, 20)
        Me.numTutorial.TabIndex = 72
        '
        'cmbText
        '
        Me.cmbText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbText.FormattingEnabled = True
        Me.cmbText.Location = New System.Drawing.Point(9, 18)
        Me.cmbText.Name = "cmbText"
        Me.cmbText.Size = New System.Drawing.Size(317, 21)
        Me.cmbText.TabIndex = 71
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 68
        Me.Label1.Text = "Request text:"
        '
        'txtLanguage
        '
        Me.txtLanguage.Location = New System.Drawing.Point(9, 58)
        Me.txtLanguage.Multiline = True
        Me.txtLanguage.Name = "txtLanguage"
        Me.txtLanguage.Size = New System.Drawing.Size(317, 151)
        Me.txtLanguage.TabIndex = 67
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(6, 7)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(87, 13)
        Me.lblLanguage.TabIndex = 70
        Me.lblLanguage.Text = "Language: None"
        '
        'scrlLanguage
        '
        Me.scrlLanguage.LargeChange = 1
        Me.scrlLanguage.Location = New System.Drawing.Point(9, 22)
        Me.scrlLanguage.Maximum = 2
        Me.scrlLanguage.Name = "scrlLanguage"
        Me.scrlLanguage.Size = New System.Drawing.Size(332, 15)
        Me.scrlLanguage.TabIndex = 69
        '
        'frmEditor_Language
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(351, 344)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.fraText)
        Me.Controls.Add(Me.lblLanguage)
        Me.Controls.Add(Me.scrlLanguage)
        Me.Name = "frmEditor_Language"
        Me.Text = "frmLanguage"
        Me.fraText.ResumeLayout(False)
        Me.fraText.PerformLayout()
        CType(Me.numTutorial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents fraText As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtLanguage As TextBox
    Friend WithEvents lblLanguage As Label
    Friend WithEvents scrlLanguage As HScrollBar
    Friend WithEvents cmbText As ComboBox
    Friend WithEvents numTutorial As NumericUpDown
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmEditor_Lights
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label()
        Me.scrlLightIndex = New System.Windows.Forms.HScrollBar()
        Me.txtRGBA = New System.Windows.Forms.TextBox()
        Me.numRatio = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBlinkRatio = New System.Windows.Forms.TextBox()
        Me.numOffsetX = New System.Windows.Forms.NumericUpDown()
        Me.numOffsetY = New System.Windows.Forms.NumericUpDown()
        CType(Me.numRatio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 9)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(52, 13)
        Me.lblName.TabIndex = 72
        Me.lblName.Text = "#0 Empty"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'scrlLightIndex
        '
        Me.scrlLightIndex.LargeChange = 1
        Me.scrlLightIndex.Location = New System.Drawing.Point(15, 24)
        Me.scrlLightIndex.Maximum = 35
        ' Mono raises ValueChanged when Minimum passes Value; .NET moves the value silently.
        RemoveHandler Me.scrlLightIndex.ValueChanged, AddressOf scrlLightIndex_Scroll
        Me.scrlLightIndex.Minimum = 1
        AddHandler Me.scrlLightIndex.ValueChanged, AddressOf scrlLightIndex_Scroll
        Me.scrlLightIndex.Name = "scrlLightIndex"
        Me.scrlLightIndex.Size = New System.Drawing.Size(340, 15)
        Me.scrlLightIndex.TabIndex = 71
        Me.scrlLightIndex.Value = 1
        '
        'txtRGBA
        '
        Me.txtRGBA.Location = New System.Drawing.Point(15, 99)
        Me.txtRGBA.Name = "txtRGBA"
        Me.txtRGBA.Size = New System.Drawing.Size(153, 20)
        Me.txtRGBA.TabIndex = 73
        '
        'numRatio
        '
        Me.numRatio.Location = New System.Drawing.Point(15, 138)
        Me.numRatio.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numRatio.Name = "numRatio"
        Me.numRatio.Size = New System.Drawing.Size(153, 20)
        Me.numRatio.TabIndex = 74
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 76
        Me.Label1.Text = "Color RGBA:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 122)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 77
        Me.Label2.Text = "Ratio:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 217)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 78
        Me.Label3.Text = "OffSet(Vector): "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 80
        Me.Label4.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(15, 60)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(153, 20)
        Me.txtName.TabIndex = 79
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(15, 295)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(101, 30)
        Me.btnCancel.TabIndex = 82
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(15, 259)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(101, 30)
        Me.btnSave.TabIndex = 81
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'picBox
        '
        Me.picBox.BackColor = System.Drawing.Color.Black
        Me.picBox.Location = New System.Drawing.Point(174, 60)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(220, 220)
        Me.picBox.TabIndex = 83
        Me.picBox.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 161)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 85
        Me.Label5.Text = "Blink Ratio:"
        '
        'txtBlinkRatio
        '
        Me.txtBlinkRatio.Location = New System.Drawing.Point(15, 177)
        Me.txtBlinkRatio.Name = "txtBlinkRatio"
        Me.txtBlinkRatio.Size = New System.Drawing.Size(153, 20)
        Me.txtBlinkRatio.TabIndex = 84
        '
        'numOffsetX
        '
        Me.numOffsetX.Location = New System.Drawing.Point(12, 233)
        Me.numOffsetX.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numOffsetX.Minimum = New Decimal(New Integer() {255, 0, 0, -2147483648})
        Me.numOffsetX.Name = "numOffsetX"
        Me.numOffsetX.Size = New System.Drawing.Size(49, 20)
        Me.numOffsetX.TabIndex = 86
        '
        'numOffsetY
        '
        Me.numOffsetY.Location = New System.Drawing.Point(67, 233)
        Me.numOffsetY.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numOffsetY.Minimum = New Decimal(New Integer() {255, 0, 0, -2147483648})
        Me.numOffsetY.Name = "numOffsetY"
        Me.numOffsetY.Size = New System.Drawing.Size(49, 20)
        Me.numOffsetY.TabIndex = 87
        '
        'frmEditor_Lights
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(406, 337)
        Me.Controls.Add(Me.numOffsetY)
        Me.Controls.Add(Me.numOffsetX)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtBlinkRatio)
        Me.Controls.Add(Me.picBox)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.numRatio)
        Me.Controls.Add(Me.txtRGBA)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.scrlLightIndex)
        Me.Name = "frmEditor_Lights"
        Me.Text = "frmEditor_Lights"
        CType(Me.numRatio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As Label
    Friend WithEvents scrlLightIndex As HScrollBar
    Friend WithEvents txtRGBA As TextBox
    Friend WithEvents numRatio As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents picBox As PictureBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtBlinkRatio As TextBox
    Friend WithEvents numOffsetX As NumericUpDown
    Friend WithEvents numOffsetY As NumericUpDown
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnimation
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
        Me.picSprite0 = New System.Windows.Forms.PictureBox()
        Me.picSprite1 = New System.Windows.Forms.PictureBox()
        Me.scrlSprite0 = New System.Windows.Forms.HScrollBar()
        Me.scrlFrameCount0 = New System.Windows.Forms.HScrollBar()
        Me.scrlLoopCount0 = New System.Windows.Forms.HScrollBar()
        Me.scrlLoopTime0 = New System.Windows.Forms.HScrollBar()
        Me.scrlXOffSet0 = New System.Windows.Forms.HScrollBar()
        Me.scrlYOffSet0 = New System.Windows.Forms.HScrollBar()
        Me.txtColorL1 = New System.Windows.Forms.TextBox()
        Me.scrlSprite1 = New System.Windows.Forms.HScrollBar()
        Me.scrlFrameCount1 = New System.Windows.Forms.HScrollBar()
        Me.scrlLoopCount1 = New System.Windows.Forms.HScrollBar()
        Me.scrlLoopTime1 = New System.Windows.Forms.HScrollBar()
        Me.scrlXOffSet1 = New System.Windows.Forms.HScrollBar()
        Me.scrlYOffSet1 = New System.Windows.Forms.HScrollBar()
        Me.txtColorL2 = New System.Windows.Forms.TextBox()
        Me.lstSound = New System.Windows.Forms.ListBox()
        Me.txtSound = New System.Windows.Forms.TextBox()
        Me.numSound = New System.Windows.Forms.NumericUpDown()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.picSprite0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSprite1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSound, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.txtName.Size = New System.Drawing.Size(404, 20)
        Me.txtName.TabIndex = 1
        '
        'picSprite0
        '
        Me.picSprite0.BackColor = System.Drawing.Color.Black
        Me.picSprite0.TabStop = False
        Me.picSprite0.Location = New System.Drawing.Point(220, 38)
        Me.picSprite0.Name = "picSprite0"
        Me.picSprite0.Size = New System.Drawing.Size(192, 192)
        Me.picSprite0.TabIndex = 2
        '
        'picSprite1
        '
        Me.picSprite1.BackColor = System.Drawing.Color.Black
        Me.picSprite1.TabStop = False
        Me.picSprite1.Location = New System.Drawing.Point(432, 38)
        Me.picSprite1.Name = "picSprite1"
        Me.picSprite1.Size = New System.Drawing.Size(192, 192)
        Me.picSprite1.TabIndex = 3
        '
        'scrlSprite0
        '
        Me.scrlSprite0.LargeChange = 1
        Me.scrlSprite0.Maximum = 255
        Me.scrlSprite0.Location = New System.Drawing.Point(220, 238)
        Me.scrlSprite0.Name = "scrlSprite0"
        Me.scrlSprite0.Size = New System.Drawing.Size(192, 17)
        Me.scrlSprite0.TabIndex = 4
        '
        'scrlFrameCount0
        '
        Me.scrlFrameCount0.LargeChange = 1
        Me.scrlFrameCount0.Maximum = 255
        Me.scrlFrameCount0.Location = New System.Drawing.Point(220, 261)
        Me.scrlFrameCount0.Name = "scrlFrameCount0"
        Me.scrlFrameCount0.Size = New System.Drawing.Size(192, 17)
        Me.scrlFrameCount0.TabIndex = 5
        '
        'scrlLoopCount0
        '
        Me.scrlLoopCount0.LargeChange = 1
        Me.scrlLoopCount0.Maximum = 255
        Me.scrlLoopCount0.Location = New System.Drawing.Point(220, 284)
        Me.scrlLoopCount0.Name = "scrlLoopCount0"
        Me.scrlLoopCount0.Size = New System.Drawing.Size(192, 17)
        Me.scrlLoopCount0.TabIndex = 6
        '
        'scrlLoopTime0
        '
        Me.scrlLoopTime0.LargeChange = 1
        Me.scrlLoopTime0.Maximum = 5000
        Me.scrlLoopTime0.Location = New System.Drawing.Point(220, 307)
        Me.scrlLoopTime0.Name = "scrlLoopTime0"
        Me.scrlLoopTime0.Size = New System.Drawing.Size(192, 17)
        Me.scrlLoopTime0.TabIndex = 7
        '
        'scrlXOffSet0
        '
        Me.scrlXOffSet0.LargeChange = 1
        Me.scrlXOffSet0.Minimum = -192
        Me.scrlXOffSet0.Maximum = 192
        Me.scrlXOffSet0.Location = New System.Drawing.Point(220, 330)
        Me.scrlXOffSet0.Name = "scrlXOffSet0"
        Me.scrlXOffSet0.Size = New System.Drawing.Size(192, 17)
        Me.scrlXOffSet0.TabIndex = 8
        '
        'scrlYOffSet0
        '
        Me.scrlYOffSet0.LargeChange = 1
        Me.scrlYOffSet0.Minimum = -192
        Me.scrlYOffSet0.Maximum = 192
        Me.scrlYOffSet0.Location = New System.Drawing.Point(220, 353)
        Me.scrlYOffSet0.Name = "scrlYOffSet0"
        Me.scrlYOffSet0.Size = New System.Drawing.Size(192, 17)
        Me.scrlYOffSet0.TabIndex = 9
        '
        'txtColorL1
        '
        Me.txtColorL1.Location = New System.Drawing.Point(220, 376)
        Me.txtColorL1.Name = "txtColorL1"
        Me.txtColorL1.Size = New System.Drawing.Size(192, 20)
        Me.txtColorL1.TabIndex = 10
        '
        'scrlSprite1
        '
        Me.scrlSprite1.LargeChange = 1
        Me.scrlSprite1.Maximum = 255
        Me.scrlSprite1.Location = New System.Drawing.Point(432, 238)
        Me.scrlSprite1.Name = "scrlSprite1"
        Me.scrlSprite1.Size = New System.Drawing.Size(192, 17)
        Me.scrlSprite1.TabIndex = 11
        '
        'scrlFrameCount1
        '
        Me.scrlFrameCount1.LargeChange = 1
        Me.scrlFrameCount1.Maximum = 255
        Me.scrlFrameCount1.Location = New System.Drawing.Point(432, 261)
        Me.scrlFrameCount1.Name = "scrlFrameCount1"
        Me.scrlFrameCount1.Size = New System.Drawing.Size(192, 17)
        Me.scrlFrameCount1.TabIndex = 12
        '
        'scrlLoopCount1
        '
        Me.scrlLoopCount1.LargeChange = 1
        Me.scrlLoopCount1.Maximum = 255
        Me.scrlLoopCount1.Location = New System.Drawing.Point(432, 284)
        Me.scrlLoopCount1.Name = "scrlLoopCount1"
        Me.scrlLoopCount1.Size = New System.Drawing.Size(192, 17)
        Me.scrlLoopCount1.TabIndex = 13
        '
        'scrlLoopTime1
        '
        Me.scrlLoopTime1.LargeChange = 1
        Me.scrlLoopTime1.Maximum = 5000
        Me.scrlLoopTime1.Location = New System.Drawing.Point(432, 307)
        Me.scrlLoopTime1.Name = "scrlLoopTime1"
        Me.scrlLoopTime1.Size = New System.Drawing.Size(192, 17)
        Me.scrlLoopTime1.TabIndex = 14
        '
        'scrlXOffSet1
        '
        Me.scrlXOffSet1.LargeChange = 1
        Me.scrlXOffSet1.Minimum = -192
        Me.scrlXOffSet1.Maximum = 192
        Me.scrlXOffSet1.Location = New System.Drawing.Point(432, 330)
        Me.scrlXOffSet1.Name = "scrlXOffSet1"
        Me.scrlXOffSet1.Size = New System.Drawing.Size(192, 17)
        Me.scrlXOffSet1.TabIndex = 15
        '
        'scrlYOffSet1
        '
        Me.scrlYOffSet1.LargeChange = 1
        Me.scrlYOffSet1.Minimum = -192
        Me.scrlYOffSet1.Maximum = 192
        Me.scrlYOffSet1.Location = New System.Drawing.Point(432, 353)
        Me.scrlYOffSet1.Name = "scrlYOffSet1"
        Me.scrlYOffSet1.Size = New System.Drawing.Size(192, 17)
        Me.scrlYOffSet1.TabIndex = 16
        '
        'txtColorL2
        '
        Me.txtColorL2.Location = New System.Drawing.Point(432, 376)
        Me.txtColorL2.Name = "txtColorL2"
        Me.txtColorL2.Size = New System.Drawing.Size(192, 20)
        Me.txtColorL2.TabIndex = 17
        '
        'lstSound
        '
        Me.lstSound.FormattingEnabled = True
        Me.lstSound.Location = New System.Drawing.Point(644, 12)
        Me.lstSound.Name = "lstSound"
        Me.lstSound.Size = New System.Drawing.Size(180, 290)
        Me.lstSound.TabIndex = 18
        '
        'txtSound
        '
        Me.txtSound.ReadOnly = True
        Me.txtSound.Location = New System.Drawing.Point(644, 308)
        Me.txtSound.Name = "txtSound"
        Me.txtSound.Size = New System.Drawing.Size(180, 20)
        Me.txtSound.TabIndex = 19
        '
        'numSound
        '
        Me.numSound.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numSound.Location = New System.Drawing.Point(644, 334)
        Me.numSound.Name = "numSound"
        Me.numSound.Size = New System.Drawing.Size(180, 20)
        Me.numSound.TabIndex = 20
        '
        'cmdSave
        '
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        Me.cmdSave.Location = New System.Drawing.Point(220, 392)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(192, 40)
        Me.cmdSave.TabIndex = 21
        '
        'cmdClose
        '
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        Me.cmdClose.Location = New System.Drawing.Point(432, 392)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(192, 40)
        Me.cmdClose.TabIndex = 22
        '
        'frmAnimation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(836, 444)
        Me.Controls.Add(Me.lstIndex)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.picSprite0)
        Me.Controls.Add(Me.picSprite1)
        Me.Controls.Add(Me.scrlSprite0)
        Me.Controls.Add(Me.scrlFrameCount0)
        Me.Controls.Add(Me.scrlLoopCount0)
        Me.Controls.Add(Me.scrlLoopTime0)
        Me.Controls.Add(Me.scrlXOffSet0)
        Me.Controls.Add(Me.scrlYOffSet0)
        Me.Controls.Add(Me.txtColorL1)
        Me.Controls.Add(Me.scrlSprite1)
        Me.Controls.Add(Me.scrlFrameCount1)
        Me.Controls.Add(Me.scrlLoopCount1)
        Me.Controls.Add(Me.scrlLoopTime1)
        Me.Controls.Add(Me.scrlXOffSet1)
        Me.Controls.Add(Me.scrlYOffSet1)
        Me.Controls.Add(Me.txtColorL2)
        Me.Controls.Add(Me.lstSound)
        Me.Controls.Add(Me.txtSound)
        Me.Controls.Add(Me.numSound)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmAnimation"
        Me.Text = "frmEditor_Animation"
        CType(Me.picSprite0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSprite1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents picSprite0 As PictureBox
    Friend WithEvents picSprite1 As PictureBox
    Friend WithEvents scrlSprite0 As HScrollBar
    Friend WithEvents scrlFrameCount0 As HScrollBar
    Friend WithEvents scrlLoopCount0 As HScrollBar
    Friend WithEvents scrlLoopTime0 As HScrollBar
    Friend WithEvents scrlXOffSet0 As HScrollBar
    Friend WithEvents scrlYOffSet0 As HScrollBar
    Friend WithEvents txtColorL1 As TextBox
    Friend WithEvents scrlSprite1 As HScrollBar
    Friend WithEvents scrlFrameCount1 As HScrollBar
    Friend WithEvents scrlLoopCount1 As HScrollBar
    Friend WithEvents scrlLoopTime1 As HScrollBar
    Friend WithEvents scrlXOffSet1 As HScrollBar
    Friend WithEvents scrlYOffSet1 As HScrollBar
    Friend WithEvents txtColorL2 As TextBox
    Friend WithEvents lstSound As ListBox
    Friend WithEvents txtSound As TextBox
    Friend WithEvents numSound As NumericUpDown
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
End Class

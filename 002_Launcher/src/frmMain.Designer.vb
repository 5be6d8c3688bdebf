<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.picBar = New System.Windows.Forms.PictureBox()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.picStart = New System.Windows.Forms.PictureBox()
        Me.picRepairClient = New System.Windows.Forms.PictureBox()
        Me.picSlider = New System.Windows.Forms.PictureBox()
        Me.picSliderLeft = New System.Windows.Forms.PictureBox()
        Me.picSliderRight = New System.Windows.Forms.PictureBox()
        Me.tmrSlider = New System.Windows.Forms.Timer(Me.components)
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.lblStable = New System.Windows.Forms.Label()
        Me.tltSlider = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblScreenshotDirectory = New System.Windows.Forms.Label()
        Me.picWebsite = New System.Windows.Forms.PictureBox()
        Me.tmrMaintenance = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRepairClient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSliderLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSliderRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWebsite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(122, 5)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(68, 19)
        Me.ProgressBar1.TabIndex = 16
        Me.ProgressBar1.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 1500
        '
        'picBar
        '
        Me.picBar.BackColor = System.Drawing.Color.Transparent
        Me.picBar.Location = New System.Drawing.Point(7, 487)
        Me.picBar.Name = "picBar"
        Me.picBar.Size = New System.Drawing.Size(494, 29)
        Me.picBar.TabIndex = 20
        Me.picBar.TabStop = False
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 1
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblStatus.Location = New System.Drawing.Point(10, 460)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(66, 16)
        Me.lblStatus.TabIndex = 21
        Me.lblStatus.Text = "Loading..."
        '
        'picStart
        '
        Me.picStart.BackColor = System.Drawing.Color.Transparent
        Me.picStart.Location = New System.Drawing.Point(504, 402)
        Me.picStart.Name = "picStart"
        Me.picStart.Size = New System.Drawing.Size(83, 82)
        Me.picStart.TabIndex = 22
        Me.picStart.TabStop = False
        '
        'picRepairClient
        '
        Me.picRepairClient.Location = New System.Drawing.Point(504, 487)
        Me.picRepairClient.Name = "picRepairClient"
        Me.picRepairClient.Size = New System.Drawing.Size(83, 29)
        Me.picRepairClient.TabIndex = 25
        Me.picRepairClient.TabStop = False
        '
        'picSlider
        '
        Me.picSlider.BackColor = System.Drawing.Color.Transparent
        Me.picSlider.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picSlider.Location = New System.Drawing.Point(9, 101)
        Me.picSlider.Name = "picSlider"
        Me.picSlider.Size = New System.Drawing.Size(576, 296)
        Me.picSlider.TabIndex = 34
        Me.picSlider.TabStop = False
        '
        'picSliderLeft
        '
        Me.picSliderLeft.BackColor = System.Drawing.Color.Transparent
        Me.picSliderLeft.Location = New System.Drawing.Point(24, 218)
        Me.picSliderLeft.Name = "picSliderLeft"
        Me.picSliderLeft.Size = New System.Drawing.Size(32, 32)
        Me.picSliderLeft.TabIndex = 35
        Me.picSliderLeft.TabStop = False
        '
        'picSliderRight
        '
        Me.picSliderRight.BackColor = System.Drawing.Color.Transparent
        Me.picSliderRight.Location = New System.Drawing.Point(537, 218)
        Me.picSliderRight.Name = "picSliderRight"
        Me.picSliderRight.Size = New System.Drawing.Size(32, 32)
        Me.picSliderRight.TabIndex = 36
        Me.picSliderRight.TabStop = False
        '
        'tmrSlider
        '
        Me.tmrSlider.Enabled = True
        Me.tmrSlider.Interval = 5000
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblVersion.Location = New System.Drawing.Point(520, 5)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(74, 13)
        Me.lblVersion.TabIndex = 37
        Me.lblVersion.Text = "Version 999"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDesc
        '
        Me.lblDesc.BackColor = System.Drawing.Color.Transparent
        Me.lblDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblDesc.Location = New System.Drawing.Point(11, 410)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(490, 42)
        Me.lblDesc.TabIndex = 38
        Me.lblDesc.Text = "Desc"
        '
        'lblStable
        '
        Me.lblStable.AutoSize = True
        Me.lblStable.BackColor = System.Drawing.Color.Transparent
        Me.lblStable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStable.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblStable.Location = New System.Drawing.Point(555, 18)
        Me.lblStable.Name = "lblStable"
        Me.lblStable.Size = New System.Drawing.Size(40, 15)
        Me.lblStable.TabIndex = 39
        Me.lblStable.Text = "(Beta)"
        '
        'lblScreenshotDirectory
        '
        Me.lblScreenshotDirectory.AutoSize = True
        Me.lblScreenshotDirectory.BackColor = System.Drawing.Color.Transparent
        Me.lblScreenshotDirectory.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblScreenshotDirectory.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScreenshotDirectory.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblScreenshotDirectory.Location = New System.Drawing.Point(470, 81)
        Me.lblScreenshotDirectory.Name = "lblScreenshotDirectory"
        Me.lblScreenshotDirectory.Size = New System.Drawing.Size(120, 15)
        Me.lblScreenshotDirectory.TabIndex = 67
        Me.lblScreenshotDirectory.Text = "Screenshot Directory"
        '
        'picWebsite
        '
        Me.picWebsite.BackColor = System.Drawing.Color.Transparent
        Me.picWebsite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picWebsite.Location = New System.Drawing.Point(7, 5)
        Me.picWebsite.Name = "picWebsite"
        Me.picWebsite.Size = New System.Drawing.Size(110, 90)
        Me.picWebsite.TabIndex = 68
        Me.picWebsite.TabStop = False
        '
        'tmrMaintenance
        '
        Me.tmrMaintenance.Enabled = True
        Me.tmrMaintenance.Interval = 30000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(594, 523)
        Me.Controls.Add(Me.picWebsite)
        Me.Controls.Add(Me.lblScreenshotDirectory)
        Me.Controls.Add(Me.lblStable)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.picSliderRight)
        Me.Controls.Add(Me.picSliderLeft)
        Me.Controls.Add(Me.picSlider)
        Me.Controls.Add(Me.picRepairClient)
        Me.Controls.Add(Me.picStart)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.picBar)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Launcher"
        Me.TransparencyKey = System.Drawing.Color.Fuchsia
        CType(Me.picBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRepairClient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSlider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSliderLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSliderRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWebsite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents picBar As System.Windows.Forms.PictureBox
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents picStart As System.Windows.Forms.PictureBox
    Friend WithEvents picRepairClient As System.Windows.Forms.PictureBox
    Friend WithEvents picSlider As System.Windows.Forms.PictureBox
    Friend WithEvents picSliderLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picSliderRight As System.Windows.Forms.PictureBox
    Friend WithEvents tmrSlider As System.Windows.Forms.Timer
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents lblStable As System.Windows.Forms.Label
    Friend WithEvents tltSlider As System.Windows.Forms.ToolTip
    Friend WithEvents lblScreenshotDirectory As System.Windows.Forms.Label
    Friend WithEvents picWebsite As System.Windows.Forms.PictureBox
    Friend WithEvents tmrMaintenance As System.Windows.Forms.Timer

End Class

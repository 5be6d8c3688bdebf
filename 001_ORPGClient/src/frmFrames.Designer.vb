<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFrames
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
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.fraFrames = New System.Windows.Forms.GroupBox()
        Me.chkPaperdolls = New System.Windows.Forms.CheckBox()
        Me.txtTimer4 = New System.Windows.Forms.TextBox()
        Me.txtTimer3 = New System.Windows.Forms.TextBox()
        Me.txtTimer2 = New System.Windows.Forms.TextBox()
        Me.txtTimer1 = New System.Windows.Forms.TextBox()
        Me.lblCharacter = New System.Windows.Forms.Label()
        Me.scrlGUIPic = New System.Windows.Forms.HScrollBar()
        Me.lblFrame4 = New System.Windows.Forms.Label()
        Me.lblFrame3 = New System.Windows.Forms.Label()
        Me.lblFrame2 = New System.Windows.Forms.Label()
        Me.lblFrame1 = New System.Windows.Forms.Label()
        Me.scrlFrame4 = New System.Windows.Forms.HScrollBar()
        Me.scrlFrame3 = New System.Windows.Forms.HScrollBar()
        Me.scrlFrame2 = New System.Windows.Forms.HScrollBar()
        Me.scrlFrame1 = New System.Windows.Forms.HScrollBar()
        Me.picFrames = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.fraPaperdoll = New System.Windows.Forms.GroupBox()
        Me.lblPFrame4 = New System.Windows.Forms.Label()
        Me.lblPFrame3 = New System.Windows.Forms.Label()
        Me.lblPFrame2 = New System.Windows.Forms.Label()
        Me.lblPFrame1 = New System.Windows.Forms.Label()
        Me.scrlPFrame4 = New System.Windows.Forms.HScrollBar()
        Me.scrlPFrame3 = New System.Windows.Forms.HScrollBar()
        Me.scrlPFrame2 = New System.Windows.Forms.HScrollBar()
        Me.scrlPFrame1 = New System.Windows.Forms.HScrollBar()
        Me.lblPaperdoll = New System.Windows.Forms.Label()
        Me.scrlPaperdoll = New System.Windows.Forms.HScrollBar()
        Me.fraLeft = New System.Windows.Forms.GroupBox()
        Me.lblLeft4 = New System.Windows.Forms.Label()
        Me.lblLeft3 = New System.Windows.Forms.Label()
        Me.lblLeft2 = New System.Windows.Forms.Label()
        Me.lblLeft1 = New System.Windows.Forms.Label()
        Me.scrlLeft4 = New System.Windows.Forms.HScrollBar()
        Me.scrlLeft3 = New System.Windows.Forms.HScrollBar()
        Me.scrlLeft2 = New System.Windows.Forms.HScrollBar()
        Me.scrlLeft1 = New System.Windows.Forms.HScrollBar()
        Me.chkKillPaperdoll = New System.Windows.Forms.CheckBox()
        Me.fraFrames.SuspendLayout()
        CType(Me.picFrames, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPaperdoll.SuspendLayout()
        Me.fraLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(180, 420)
        Me.lstIndex.TabIndex = 2
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(198, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(187, 20)
        Me.txtName.TabIndex = 16
        '
        'fraFrames
        '
        Me.fraFrames.Controls.Add(Me.chkPaperdolls)
        Me.fraFrames.Controls.Add(Me.txtTimer4)
        Me.fraFrames.Controls.Add(Me.txtTimer3)
        Me.fraFrames.Controls.Add(Me.txtTimer2)
        Me.fraFrames.Controls.Add(Me.txtTimer1)
        Me.fraFrames.Controls.Add(Me.lblCharacter)
        Me.fraFrames.Controls.Add(Me.scrlGUIPic)
        Me.fraFrames.Controls.Add(Me.lblFrame4)
        Me.fraFrames.Controls.Add(Me.lblFrame3)
        Me.fraFrames.Controls.Add(Me.lblFrame2)
        Me.fraFrames.Controls.Add(Me.lblFrame1)
        Me.fraFrames.Controls.Add(Me.scrlFrame4)
        Me.fraFrames.Controls.Add(Me.scrlFrame3)
        Me.fraFrames.Controls.Add(Me.scrlFrame2)
        Me.fraFrames.Controls.Add(Me.scrlFrame1)
        Me.fraFrames.Location = New System.Drawing.Point(198, 38)
        Me.fraFrames.Name = "fraFrames"
        Me.fraFrames.Size = New System.Drawing.Size(187, 230)
        Me.fraFrames.TabIndex = 17
        Me.fraFrames.TabStop = False
        Me.fraFrames.Text = "Animaciones"
        '
        'chkPaperdolls
        '
        Me.chkPaperdolls.AutoSize = True
        Me.chkPaperdolls.Location = New System.Drawing.Point(64, 204)
        Me.chkPaperdolls.Name = "chkPaperdolls"
        Me.chkPaperdolls.Size = New System.Drawing.Size(108, 17)
        Me.chkPaperdolls.TabIndex = 64
        Me.chkPaperdolls.Text = "Active Paperdolls"
        Me.chkPaperdolls.UseVisualStyleBackColor = True
        '
        'txtTimer4
        '
        Me.txtTimer4.Location = New System.Drawing.Point(13, 202)
        Me.txtTimer4.Name = "txtTimer4"
        Me.txtTimer4.Size = New System.Drawing.Size(45, 20)
        Me.txtTimer4.TabIndex = 63
        Me.txtTimer4.Text = "0"
        '
        'txtTimer3
        '
        Me.txtTimer3.Location = New System.Drawing.Point(115, 176)
        Me.txtTimer3.Name = "txtTimer3"
        Me.txtTimer3.Size = New System.Drawing.Size(45, 20)
        Me.txtTimer3.TabIndex = 62
        Me.txtTimer3.Text = "0"
        '
        'txtTimer2
        '
        Me.txtTimer2.Location = New System.Drawing.Point(64, 176)
        Me.txtTimer2.Name = "txtTimer2"
        Me.txtTimer2.Size = New System.Drawing.Size(45, 20)
        Me.txtTimer2.TabIndex = 61
        Me.txtTimer2.Text = "0"
        '
        'txtTimer1
        '
        Me.txtTimer1.Location = New System.Drawing.Point(13, 176)
        Me.txtTimer1.Name = "txtTimer1"
        Me.txtTimer1.Size = New System.Drawing.Size(45, 20)
        Me.txtTimer1.TabIndex = 60
        Me.txtTimer1.Text = "0"
        '
        'lblCharacter
        '
        Me.lblCharacter.AutoSize = True
        Me.lblCharacter.Location = New System.Drawing.Point(8, 16)
        Me.lblCharacter.Name = "lblCharacter"
        Me.lblCharacter.Size = New System.Drawing.Size(34, 13)
        Me.lblCharacter.TabIndex = 59
        Me.lblCharacter.Text = "Pic: 0"
        '
        'scrlGUIPic
        '
        Me.scrlGUIPic.LargeChange = 1
        Me.scrlGUIPic.Location = New System.Drawing.Point(11, 29)
        Me.scrlGUIPic.Name = "scrlGUIPic"
        Me.scrlGUIPic.Size = New System.Drawing.Size(152, 12)
        Me.scrlGUIPic.TabIndex = 58
        '
        'lblFrame4
        '
        Me.lblFrame4.AutoSize = True
        Me.lblFrame4.Location = New System.Drawing.Point(8, 141)
        Me.lblFrame4.Name = "lblFrame4"
        Me.lblFrame4.Size = New System.Drawing.Size(48, 13)
        Me.lblFrame4.TabIndex = 57
        Me.lblFrame4.Text = "Frame: 0"
        '
        'lblFrame3
        '
        Me.lblFrame3.AccessibleRole = System.Windows.Forms.AccessibleRole.OutlineButton
        Me.lblFrame3.AutoSize = True
        Me.lblFrame3.Location = New System.Drawing.Point(8, 114)
        Me.lblFrame3.Name = "lblFrame3"
        Me.lblFrame3.Size = New System.Drawing.Size(48, 13)
        Me.lblFrame3.TabIndex = 56
        Me.lblFrame3.Text = "Frame: 0"
        '
        'lblFrame2
        '
        Me.lblFrame2.AutoSize = True
        Me.lblFrame2.Location = New System.Drawing.Point(8, 87)
        Me.lblFrame2.Name = "lblFrame2"
        Me.lblFrame2.Size = New System.Drawing.Size(48, 13)
        Me.lblFrame2.TabIndex = 55
        Me.lblFrame2.Text = "Frame: 0"
        '
        'lblFrame1
        '
        Me.lblFrame1.AutoSize = True
        Me.lblFrame1.Location = New System.Drawing.Point(8, 60)
        Me.lblFrame1.Name = "lblFrame1"
        Me.lblFrame1.Size = New System.Drawing.Size(48, 13)
        Me.lblFrame1.TabIndex = 54
        Me.lblFrame1.Text = "Frame: 0"
        '
        'scrlFrame4
        '
        Me.scrlFrame4.LargeChange = 1
        Me.scrlFrame4.Location = New System.Drawing.Point(11, 154)
        Me.scrlFrame4.Name = "scrlFrame4"
        Me.scrlFrame4.Size = New System.Drawing.Size(152, 12)
        Me.scrlFrame4.TabIndex = 53
        '
        'scrlFrame3
        '
        Me.scrlFrame3.LargeChange = 1
        Me.scrlFrame3.Location = New System.Drawing.Point(11, 127)
        Me.scrlFrame3.Name = "scrlFrame3"
        Me.scrlFrame3.Size = New System.Drawing.Size(152, 12)
        Me.scrlFrame3.TabIndex = 52
        '
        'scrlFrame2
        '
        Me.scrlFrame2.LargeChange = 1
        Me.scrlFrame2.Location = New System.Drawing.Point(11, 100)
        Me.scrlFrame2.Name = "scrlFrame2"
        Me.scrlFrame2.Size = New System.Drawing.Size(152, 12)
        Me.scrlFrame2.TabIndex = 51
        '
        'scrlFrame1
        '
        Me.scrlFrame1.LargeChange = 1
        Me.scrlFrame1.Location = New System.Drawing.Point(11, 73)
        Me.scrlFrame1.Name = "scrlFrame1"
        Me.scrlFrame1.Size = New System.Drawing.Size(152, 12)
        Me.scrlFrame1.TabIndex = 50
        '
        'picFrames
        '
        Me.picFrames.BackColor = System.Drawing.Color.Black
        Me.picFrames.Location = New System.Drawing.Point(684, 12)
        Me.picFrames.Name = "picFrames"
        Me.picFrames.Size = New System.Drawing.Size(481, 420)
        Me.picFrames.TabIndex = 18
        Me.picFrames.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(1015, 438)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 35)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(859, 438)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(150, 35)
        Me.Button2.TabIndex = 20
        Me.Button2.Text = "Save"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'fraPaperdoll
        '
        Me.fraPaperdoll.Controls.Add(Me.lblPFrame4)
        Me.fraPaperdoll.Controls.Add(Me.lblPFrame3)
        Me.fraPaperdoll.Controls.Add(Me.lblPFrame2)
        Me.fraPaperdoll.Controls.Add(Me.lblPFrame1)
        Me.fraPaperdoll.Controls.Add(Me.scrlPFrame4)
        Me.fraPaperdoll.Controls.Add(Me.scrlPFrame3)
        Me.fraPaperdoll.Controls.Add(Me.scrlPFrame2)
        Me.fraPaperdoll.Controls.Add(Me.scrlPFrame1)
        Me.fraPaperdoll.Controls.Add(Me.lblPaperdoll)
        Me.fraPaperdoll.Controls.Add(Me.scrlPaperdoll)
        Me.fraPaperdoll.Location = New System.Drawing.Point(199, 270)
        Me.fraPaperdoll.Name = "fraPaperdoll"
        Me.fraPaperdoll.Size = New System.Drawing.Size(186, 162)
        Me.fraPaperdoll.TabIndex = 21
        Me.fraPaperdoll.TabStop = False
        Me.fraPaperdoll.Text = "Paperdoll"
        '
        'lblPFrame4
        '
        Me.lblPFrame4.AutoSize = True
        Me.lblPFrame4.Location = New System.Drawing.Point(7, 131)
        Me.lblPFrame4.Name = "lblPFrame4"
        Me.lblPFrame4.Size = New System.Drawing.Size(48, 13)
        Me.lblPFrame4.TabIndex = 84
        Me.lblPFrame4.Text = "Frame: 0"
        '
        'lblPFrame3
        '
        Me.lblPFrame3.AccessibleRole = System.Windows.Forms.AccessibleRole.OutlineButton
        Me.lblPFrame3.AutoSize = True
        Me.lblPFrame3.Location = New System.Drawing.Point(7, 104)
        Me.lblPFrame3.Name = "lblPFrame3"
        Me.lblPFrame3.Size = New System.Drawing.Size(48, 13)
        Me.lblPFrame3.TabIndex = 83
        Me.lblPFrame3.Text = "Frame: 0"
        '
        'lblPFrame2
        '
        Me.lblPFrame2.AutoSize = True
        Me.lblPFrame2.Location = New System.Drawing.Point(7, 77)
        Me.lblPFrame2.Name = "lblPFrame2"
        Me.lblPFrame2.Size = New System.Drawing.Size(48, 13)
        Me.lblPFrame2.TabIndex = 82
        Me.lblPFrame2.Text = "Frame: 0"
        '
        'lblPFrame1
        '
        Me.lblPFrame1.AutoSize = True
        Me.lblPFrame1.Location = New System.Drawing.Point(7, 50)
        Me.lblPFrame1.Name = "lblPFrame1"
        Me.lblPFrame1.Size = New System.Drawing.Size(48, 13)
        Me.lblPFrame1.TabIndex = 81
        Me.lblPFrame1.Text = "Frame: 0"
        '
        'scrlPFrame4
        '
        Me.scrlPFrame4.LargeChange = 1
        Me.scrlPFrame4.Location = New System.Drawing.Point(10, 144)
        Me.scrlPFrame4.Name = "scrlPFrame4"
        Me.scrlPFrame4.Size = New System.Drawing.Size(152, 12)
        Me.scrlPFrame4.TabIndex = 80
        '
        'scrlPFrame3
        '
        Me.scrlPFrame3.LargeChange = 1
        Me.scrlPFrame3.Location = New System.Drawing.Point(10, 117)
        Me.scrlPFrame3.Name = "scrlPFrame3"
        Me.scrlPFrame3.Size = New System.Drawing.Size(152, 12)
        Me.scrlPFrame3.TabIndex = 79
        '
        'scrlPFrame2
        '
        Me.scrlPFrame2.LargeChange = 1
        Me.scrlPFrame2.Location = New System.Drawing.Point(10, 90)
        Me.scrlPFrame2.Name = "scrlPFrame2"
        Me.scrlPFrame2.Size = New System.Drawing.Size(152, 12)
        Me.scrlPFrame2.TabIndex = 78
        '
        'scrlPFrame1
        '
        Me.scrlPFrame1.LargeChange = 1
        Me.scrlPFrame1.Location = New System.Drawing.Point(10, 63)
        Me.scrlPFrame1.Name = "scrlPFrame1"
        Me.scrlPFrame1.Size = New System.Drawing.Size(152, 12)
        Me.scrlPFrame1.TabIndex = 77
        '
        'lblPaperdoll
        '
        Me.lblPaperdoll.AutoSize = True
        Me.lblPaperdoll.Location = New System.Drawing.Point(7, 14)
        Me.lblPaperdoll.Name = "lblPaperdoll"
        Me.lblPaperdoll.Size = New System.Drawing.Size(63, 13)
        Me.lblPaperdoll.TabIndex = 76
        Me.lblPaperdoll.Text = "Paperdoll: 0"
        '
        'scrlPaperdoll
        '
        Me.scrlPaperdoll.LargeChange = 1
        Me.scrlPaperdoll.Location = New System.Drawing.Point(10, 27)
        Me.scrlPaperdoll.Maximum = 300
        Me.scrlPaperdoll.Name = "scrlPaperdoll"
        Me.scrlPaperdoll.Size = New System.Drawing.Size(152, 12)
        Me.scrlPaperdoll.TabIndex = 75
        '
        'fraLeft
        '
        Me.fraLeft.Controls.Add(Me.lblLeft4)
        Me.fraLeft.Controls.Add(Me.lblLeft3)
        Me.fraLeft.Controls.Add(Me.lblLeft2)
        Me.fraLeft.Controls.Add(Me.lblLeft1)
        Me.fraLeft.Controls.Add(Me.scrlLeft4)
        Me.fraLeft.Controls.Add(Me.scrlLeft3)
        Me.fraLeft.Controls.Add(Me.scrlLeft2)
        Me.fraLeft.Controls.Add(Me.scrlLeft1)
        Me.fraLeft.Location = New System.Drawing.Point(391, 38)
        Me.fraLeft.Name = "fraLeft"
        Me.fraLeft.Size = New System.Drawing.Size(186, 132)
        Me.fraLeft.TabIndex = 22
        Me.fraLeft.TabStop = False
        Me.fraLeft.Text = "Left"
        '
        'lblLeft4
        '
        Me.lblLeft4.AutoSize = True
        Me.lblLeft4.Location = New System.Drawing.Point(6, 97)
        Me.lblLeft4.Name = "lblLeft4"
        Me.lblLeft4.Size = New System.Drawing.Size(37, 13)
        Me.lblLeft4.TabIndex = 84
        Me.lblLeft4.Text = "Left: 0"
        '
        'lblLeft3
        '
        Me.lblLeft3.AccessibleRole = System.Windows.Forms.AccessibleRole.OutlineButton
        Me.lblLeft3.AutoSize = True
        Me.lblLeft3.Location = New System.Drawing.Point(6, 70)
        Me.lblLeft3.Name = "lblLeft3"
        Me.lblLeft3.Size = New System.Drawing.Size(37, 13)
        Me.lblLeft3.TabIndex = 83
        Me.lblLeft3.Text = "Left: 0"
        '
        'lblLeft2
        '
        Me.lblLeft2.AutoSize = True
        Me.lblLeft2.Location = New System.Drawing.Point(6, 43)
        Me.lblLeft2.Name = "lblLeft2"
        Me.lblLeft2.Size = New System.Drawing.Size(37, 13)
        Me.lblLeft2.TabIndex = 82
        Me.lblLeft2.Text = "Left: 0"
        '
        'lblLeft1
        '
        Me.lblLeft1.AutoSize = True
        Me.lblLeft1.Location = New System.Drawing.Point(6, 16)
        Me.lblLeft1.Name = "lblLeft1"
        Me.lblLeft1.Size = New System.Drawing.Size(37, 13)
        Me.lblLeft1.TabIndex = 81
        Me.lblLeft1.Text = "Left: 0"
        '
        'scrlLeft4
        '
        Me.scrlLeft4.LargeChange = 1
        Me.scrlLeft4.Location = New System.Drawing.Point(9, 110)
        Me.scrlLeft4.Name = "scrlLeft4"
        Me.scrlLeft4.Size = New System.Drawing.Size(152, 12)
        Me.scrlLeft4.TabIndex = 80
        '
        'scrlLeft3
        '
        Me.scrlLeft3.LargeChange = 1
        Me.scrlLeft3.Location = New System.Drawing.Point(9, 83)
        Me.scrlLeft3.Name = "scrlLeft3"
        Me.scrlLeft3.Size = New System.Drawing.Size(152, 12)
        Me.scrlLeft3.TabIndex = 79
        '
        'scrlLeft2
        '
        Me.scrlLeft2.LargeChange = 1
        Me.scrlLeft2.Location = New System.Drawing.Point(9, 56)
        Me.scrlLeft2.Name = "scrlLeft2"
        Me.scrlLeft2.Size = New System.Drawing.Size(152, 12)
        Me.scrlLeft2.TabIndex = 78
        '
        'scrlLeft1
        '
        Me.scrlLeft1.LargeChange = 1
        Me.scrlLeft1.Location = New System.Drawing.Point(9, 29)
        Me.scrlLeft1.Name = "scrlLeft1"
        Me.scrlLeft1.Size = New System.Drawing.Size(152, 12)
        Me.scrlLeft1.TabIndex = 77
        '
        'chkKillPaperdoll
        '
        Me.chkKillPaperdoll.AutoSize = True
        Me.chkKillPaperdoll.Location = New System.Drawing.Point(400, 179)
        Me.chkKillPaperdoll.Name = "chkKillPaperdoll"
        Me.chkKillPaperdoll.Size = New System.Drawing.Size(86, 17)
        Me.chkKillPaperdoll.TabIndex = 65
        Me.chkKillPaperdoll.Text = "Kill Paperdoll"
        Me.chkKillPaperdoll.UseVisualStyleBackColor = True
        '
        'frmEditor_Frame
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1177, 483)
        Me.Controls.Add(Me.chkKillPaperdoll)
        Me.Controls.Add(Me.fraLeft)
        Me.Controls.Add(Me.fraPaperdoll)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.picFrames)
        Me.Controls.Add(Me.fraFrames)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lstIndex)
        Me.Name = "frmEditor_Frame"
        Me.Text = "frmEditor_Frames"
        Me.fraFrames.ResumeLayout(False)
        Me.fraFrames.PerformLayout()
        CType(Me.picFrames, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPaperdoll.ResumeLayout(False)
        Me.fraPaperdoll.PerformLayout()
        Me.fraLeft.ResumeLayout(False)
        Me.fraLeft.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents fraFrames As GroupBox
    Friend WithEvents lblFrame4 As Label
    Friend WithEvents lblFrame3 As Label
    Friend WithEvents lblFrame2 As Label
    Friend WithEvents lblFrame1 As Label
    Friend WithEvents scrlFrame4 As HScrollBar
    Friend WithEvents scrlFrame3 As HScrollBar
    Friend WithEvents scrlFrame2 As HScrollBar
    Friend WithEvents scrlFrame1 As HScrollBar
    Friend WithEvents lblCharacter As Label
    Friend WithEvents scrlGUIPic As HScrollBar
    Friend WithEvents picFrames As PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents txtTimer4 As TextBox
    Friend WithEvents txtTimer3 As TextBox
    Friend WithEvents txtTimer2 As TextBox
    Friend WithEvents txtTimer1 As TextBox
    Friend WithEvents chkPaperdolls As CheckBox
    Friend WithEvents fraPaperdoll As GroupBox
    Friend WithEvents lblPFrame4 As Label
    Friend WithEvents lblPFrame3 As Label
    Friend WithEvents lblPFrame2 As Label
    Friend WithEvents lblPFrame1 As Label
    Friend WithEvents scrlPFrame4 As HScrollBar
    Friend WithEvents scrlPFrame3 As HScrollBar
    Friend WithEvents scrlPFrame2 As HScrollBar
    Friend WithEvents scrlPFrame1 As HScrollBar
    Friend WithEvents lblPaperdoll As Label
    Friend WithEvents scrlPaperdoll As HScrollBar
    Friend WithEvents fraLeft As GroupBox
    Friend WithEvents lblLeft4 As Label
    Friend WithEvents lblLeft3 As Label
    Friend WithEvents lblLeft2 As Label
    Friend WithEvents lblLeft1 As Label
    Friend WithEvents scrlLeft4 As HScrollBar
    Friend WithEvents scrlLeft3 As HScrollBar
    Friend WithEvents scrlLeft2 As HScrollBar
    Friend WithEvents scrlLeft1 As HScrollBar
    Friend WithEvents chkKillPaperdoll As CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmEditor_MapAnimation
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
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.scrlNum = New System.Windows.Forms.HScrollBar()
        Me.lblSprite = New System.Windows.Forms.Label()
        Me.scrlSprite = New System.Windows.Forms.HScrollBar()
        Me.lblMapNum = New System.Windows.Forms.Label()
        Me.scrlMapNum = New System.Windows.Forms.HScrollBar()
        Me.fraMap = New System.Windows.Forms.GroupBox()
        Me.numHeight = New System.Windows.Forms.NumericUpDown()
        Me.numWidth = New System.Windows.Forms.NumericUpDown()
        Me.chkEachSprite = New System.Windows.Forms.CheckBox()
        Me.cmbSize = New System.Windows.Forms.ComboBox()
        Me.chkTransport = New System.Windows.Forms.CheckBox()
        Me.scrlYOffset = New System.Windows.Forms.HScrollBar()
        Me.lblYOffset = New System.Windows.Forms.Label()
        Me.scrlXOffset = New System.Windows.Forms.HScrollBar()
        Me.lblXOffset = New System.Windows.Forms.Label()
        Me.chkMapAnimation = New System.Windows.Forms.CheckBox()
        Me.chkLoop = New System.Windows.Forms.CheckBox()
        Me.chkLayer = New System.Windows.Forms.CheckBox()
        Me.chkFrames = New System.Windows.Forms.CheckBox()
        Me.scrlY = New System.Windows.Forms.HScrollBar()
        Me.lblY = New System.Windows.Forms.Label()
        Me.scrlX = New System.Windows.Forms.HScrollBar()
        Me.lblX = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.numWeatherRate = New System.Windows.Forms.NumericUpDown()
        Me.numWeatherSpeed = New System.Windows.Forms.NumericUpDown()
        Me.lblWeatherRate = New System.Windows.Forms.Label()
        Me.lblWeatherSpeed = New System.Windows.Forms.Label()
        Me.scrlWeatherType = New System.Windows.Forms.HScrollBar()
        Me.lblWeatherType = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.scrlEarthSprite3 = New System.Windows.Forms.HScrollBar()
        Me.lblEarthSprite3 = New System.Windows.Forms.Label()
        Me.scrlEarthSprite2 = New System.Windows.Forms.HScrollBar()
        Me.lblEarthSprite2 = New System.Windows.Forms.Label()
        Me.scrlEarthSprite1 = New System.Windows.Forms.HScrollBar()
        Me.lblEarthSprite1 = New System.Windows.Forms.Label()
        Me.scrlEarthType = New System.Windows.Forms.HScrollBar()
        Me.lblEarthType = New System.Windows.Forms.Label()
        Me.cmbWorld = New System.Windows.Forms.ComboBox()
        Me.fraMap.SuspendLayout()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numWeatherRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numWeatherSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(15, 346)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(150, 35)
        Me.cmdSave.TabIndex = 22
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(187, 346)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(150, 35)
        Me.cmdClose.TabIndex = 21
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'scrlNum
        '
        Me.scrlNum.LargeChange = 1
        Me.scrlNum.Location = New System.Drawing.Point(9, 18)
        Me.scrlNum.Maximum = 25
        ' Mono raises ValueChanged when Minimum passes Value; .NET moves the value silently.
        RemoveHandler Me.scrlNum.ValueChanged, AddressOf scrlNum_Scroll
        Me.scrlNum.Minimum = 1
        AddHandler Me.scrlNum.ValueChanged, AddressOf scrlNum_Scroll
        Me.scrlNum.Name = "scrlNum"
        Me.scrlNum.Size = New System.Drawing.Size(303, 15)
        Me.scrlNum.TabIndex = 55
        Me.scrlNum.Value = 1
        '
        'lblSprite
        '
        Me.lblSprite.AutoSize = True
        Me.lblSprite.Location = New System.Drawing.Point(6, 42)
        Me.lblSprite.Name = "lblSprite"
        Me.lblSprite.Size = New System.Drawing.Size(46, 13)
        Me.lblSprite.TabIndex = 58
        Me.lblSprite.Text = "Sprite: 0"
        '
        'scrlSprite
        '
        Me.scrlSprite.LargeChange = 1
        Me.scrlSprite.Location = New System.Drawing.Point(9, 55)
        Me.scrlSprite.Name = "scrlSprite"
        Me.scrlSprite.Size = New System.Drawing.Size(303, 16)
        Me.scrlSprite.TabIndex = 57
        '
        'lblMapNum
        '
        Me.lblMapNum.AutoSize = True
        Me.lblMapNum.Location = New System.Drawing.Point(12, 9)
        Me.lblMapNum.Name = "lblMapNum"
        Me.lblMapNum.Size = New System.Drawing.Size(40, 13)
        Me.lblMapNum.TabIndex = 62
        Me.lblMapNum.Text = "Map: 1"
        '
        'scrlMapNum
        '
        Me.scrlMapNum.LargeChange = 1
        Me.scrlMapNum.Location = New System.Drawing.Point(15, 22)
        ' Mono raises ValueChanged when Minimum passes Value; .NET moves the value silently.
        RemoveHandler Me.scrlMapNum.ValueChanged, AddressOf scrlNum_Scroll
        Me.scrlMapNum.Minimum = 1
        AddHandler Me.scrlMapNum.ValueChanged, AddressOf scrlNum_Scroll
        Me.scrlMapNum.Name = "scrlMapNum"
        Me.scrlMapNum.Size = New System.Drawing.Size(322, 15)
        Me.scrlMapNum.TabIndex = 61
        Me.scrlMapNum.Value = 1
        '
        'fraMap
        '
        Me.fraMap.Controls.Add(Me.numHeight)
        Me.fraMap.Controls.Add(Me.numWidth)
        Me.fraMap.Controls.Add(Me.chkEachSprite)
        Me.fraMap.Controls.Add(Me.cmbSize)
        Me.fraMap.Controls.Add(Me.chkTransport)
        Me.fraMap.Controls.Add(Me.scrlYOffset)
        Me.fraMap.Controls.Add(Me.lblYOffset)
        Me.fraMap.Controls.Add(Me.scrlXOffset)
        Me.fraMap.Controls.Add(Me.lblXOffset)
        Me.fraMap.Controls.Add(Me.chkMapAnimation)
        Me.fraMap.Controls.Add(Me.chkLoop)
        Me.fraMap.Controls.Add(Me.chkLayer)
        Me.fraMap.Controls.Add(Me.chkFrames)
        Me.fraMap.Controls.Add(Me.scrlY)
        Me.fraMap.Controls.Add(Me.lblY)
        Me.fraMap.Controls.Add(Me.scrlX)
        Me.fraMap.Controls.Add(Me.lblX)
        Me.fraMap.Controls.Add(Me.scrlNum)
        Me.fraMap.Controls.Add(Me.scrlSprite)
        Me.fraMap.Controls.Add(Me.lblSprite)
        Me.fraMap.Location = New System.Drawing.Point(15, 49)
        Me.fraMap.Name = "fraMap"
        Me.fraMap.Size = New System.Drawing.Size(322, 291)
        Me.fraMap.TabIndex = 63
        Me.fraMap.TabStop = False
        Me.fraMap.Text = "Map Animation: 1"
        '
        'numHeight
        '
        Me.numHeight.Enabled = False
        Me.numHeight.Location = New System.Drawing.Point(156, 193)
        Me.numHeight.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numHeight.Name = "numHeight"
        Me.numHeight.Size = New System.Drawing.Size(44, 20)
        Me.numHeight.TabIndex = 77
        '
        'numWidth
        '
        Me.numWidth.Enabled = False
        Me.numWidth.Location = New System.Drawing.Point(106, 194)
        Me.numWidth.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numWidth.Name = "numWidth"
        Me.numWidth.Size = New System.Drawing.Size(44, 20)
        Me.numWidth.TabIndex = 76
        '
        'chkEachSprite
        '
        Me.chkEachSprite.AutoSize = True
        Me.chkEachSprite.Location = New System.Drawing.Point(206, 195)
        Me.chkEachSprite.Name = "chkEachSprite"
        Me.chkEachSprite.Size = New System.Drawing.Size(81, 17)
        Me.chkEachSprite.TabIndex = 75
        Me.chkEachSprite.Text = "Each Sprite"
        Me.chkEachSprite.UseVisualStyleBackColor = True
        '
        'cmbSize
        '
        Me.cmbSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSize.FormattingEnabled = True
        Me.cmbSize.Items.AddRange(New Object() {"Custom", "32x32", "64x64", "96x96", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13"})
        Me.cmbSize.Location = New System.Drawing.Point(9, 193)
        Me.cmbSize.Name = "cmbSize"
        Me.cmbSize.Size = New System.Drawing.Size(91, 21)
        Me.cmbSize.TabIndex = 74
        '
        'chkTransport
        '
        Me.chkTransport.AutoSize = True
        Me.chkTransport.Location = New System.Drawing.Point(226, 240)
        Me.chkTransport.Name = "chkTransport"
        Me.chkTransport.Size = New System.Drawing.Size(75, 17)
        Me.chkTransport.TabIndex = 73
        Me.chkTransport.Text = "Guardian?"
        Me.chkTransport.UseVisualStyleBackColor = True
        '
        'scrlYOffset
        '
        Me.scrlYOffset.LargeChange = 1
        Me.scrlYOffset.Location = New System.Drawing.Point(9, 172)
        Me.scrlYOffset.Name = "scrlYOffset"
        Me.scrlYOffset.Size = New System.Drawing.Size(303, 16)
        Me.scrlYOffset.TabIndex = 71
        '
        'lblYOffset
        '
        Me.lblYOffset.AutoSize = True
        Me.lblYOffset.Location = New System.Drawing.Point(6, 159)
        Me.lblYOffset.Name = "lblYOffset"
        Me.lblYOffset.Size = New System.Drawing.Size(26, 13)
        Me.lblYOffset.TabIndex = 72
        Me.lblYOffset.Text = "Y: 0"
        '
        'scrlXOffset
        '
        Me.scrlXOffset.LargeChange = 1
        Me.scrlXOffset.Location = New System.Drawing.Point(9, 143)
        Me.scrlXOffset.Name = "scrlXOffset"
        Me.scrlXOffset.Size = New System.Drawing.Size(303, 16)
        Me.scrlXOffset.TabIndex = 69
        '
        'lblXOffset
        '
        Me.lblXOffset.AutoSize = True
        Me.lblXOffset.Location = New System.Drawing.Point(6, 130)
        Me.lblXOffset.Name = "lblXOffset"
        Me.lblXOffset.Size = New System.Drawing.Size(26, 13)
        Me.lblXOffset.TabIndex = 70
        Me.lblXOffset.Text = "X: 0"
        '
        'chkMapAnimation
        '
        Me.chkMapAnimation.AutoSize = True
        Me.chkMapAnimation.Location = New System.Drawing.Point(9, 243)
        Me.chkMapAnimation.Name = "chkMapAnimation"
        Me.chkMapAnimation.Size = New System.Drawing.Size(91, 17)
        Me.chkMapAnimation.TabIndex = 68
        Me.chkMapAnimation.Text = "Set Animation"
        Me.chkMapAnimation.UseVisualStyleBackColor = True
        '
        'chkLoop
        '
        Me.chkLoop.AutoSize = True
        Me.chkLoop.Location = New System.Drawing.Point(9, 266)
        Me.chkLoop.Name = "chkLoop"
        Me.chkLoop.Size = New System.Drawing.Size(50, 17)
        Me.chkLoop.TabIndex = 67
        Me.chkLoop.Text = "Loop"
        Me.chkLoop.UseVisualStyleBackColor = True
        '
        'chkLayer
        '
        Me.chkLayer.AutoSize = True
        Me.chkLayer.Location = New System.Drawing.Point(9, 220)
        Me.chkLayer.Name = "chkLayer"
        Me.chkLayer.Size = New System.Drawing.Size(55, 17)
        Me.chkLayer.TabIndex = 66
        Me.chkLayer.Text = "Fringe"
        Me.chkLayer.UseVisualStyleBackColor = True
        '
        'chkFrames
        '
        Me.chkFrames.AutoSize = True
        Me.chkFrames.Location = New System.Drawing.Point(257, 217)
        Me.chkFrames.Name = "chkFrames"
        Me.chkFrames.Size = New System.Drawing.Size(55, 17)
        Me.chkFrames.TabIndex = 65
        Me.chkFrames.Text = "10 Frs"
        Me.chkFrames.UseVisualStyleBackColor = True
        '
        'scrlY
        '
        Me.scrlY.LargeChange = 1
        Me.scrlY.Location = New System.Drawing.Point(9, 113)
        Me.scrlY.Name = "scrlY"
        Me.scrlY.Size = New System.Drawing.Size(303, 16)
        Me.scrlY.TabIndex = 61
        '
        'lblY
        '
        Me.lblY.AutoSize = True
        Me.lblY.Location = New System.Drawing.Point(6, 100)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(26, 13)
        Me.lblY.TabIndex = 62
        Me.lblY.Text = "Y: 0"
        '
        'scrlX
        '
        Me.scrlX.LargeChange = 1
        Me.scrlX.Location = New System.Drawing.Point(9, 84)
        Me.scrlX.Name = "scrlX"
        Me.scrlX.Size = New System.Drawing.Size(303, 16)
        Me.scrlX.TabIndex = 59
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(6, 71)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(26, 13)
        Me.lblX.TabIndex = 60
        Me.lblX.Text = "X: 0"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.numWeatherRate)
        Me.GroupBox1.Controls.Add(Me.numWeatherSpeed)
        Me.GroupBox1.Controls.Add(Me.lblWeatherRate)
        Me.GroupBox1.Controls.Add(Me.lblWeatherSpeed)
        Me.GroupBox1.Controls.Add(Me.scrlWeatherType)
        Me.GroupBox1.Controls.Add(Me.lblWeatherType)
        Me.GroupBox1.Location = New System.Drawing.Point(343, 49)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(289, 104)
        Me.GroupBox1.TabIndex = 64
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Weather"
        '
        'numWeatherRate
        '
        Me.numWeatherRate.Location = New System.Drawing.Point(135, 74)
        Me.numWeatherRate.Name = "numWeatherRate"
        Me.numWeatherRate.Size = New System.Drawing.Size(120, 20)
        Me.numWeatherRate.TabIndex = 66
        '
        'numWeatherSpeed
        '
        Me.numWeatherSpeed.Location = New System.Drawing.Point(9, 74)
        Me.numWeatherSpeed.Name = "numWeatherSpeed"
        Me.numWeatherSpeed.Size = New System.Drawing.Size(120, 20)
        Me.numWeatherSpeed.TabIndex = 65
        '
        'lblWeatherRate
        '
        Me.lblWeatherRate.AutoSize = True
        Me.lblWeatherRate.Location = New System.Drawing.Point(132, 55)
        Me.lblWeatherRate.Name = "lblWeatherRate"
        Me.lblWeatherRate.Size = New System.Drawing.Size(33, 13)
        Me.lblWeatherRate.TabIndex = 64
        Me.lblWeatherRate.Text = "Rate:"
        '
        'lblWeatherSpeed
        '
        Me.lblWeatherSpeed.AutoSize = True
        Me.lblWeatherSpeed.Location = New System.Drawing.Point(6, 58)
        Me.lblWeatherSpeed.Name = "lblWeatherSpeed"
        Me.lblWeatherSpeed.Size = New System.Drawing.Size(41, 13)
        Me.lblWeatherSpeed.TabIndex = 62
        Me.lblWeatherSpeed.Text = "Speed:"
        '
        'scrlWeatherType
        '
        Me.scrlWeatherType.LargeChange = 1
        Me.scrlWeatherType.Location = New System.Drawing.Point(3, 33)
        Me.scrlWeatherType.Name = "scrlWeatherType"
        Me.scrlWeatherType.Size = New System.Drawing.Size(252, 16)
        Me.scrlWeatherType.TabIndex = 59
        '
        'lblWeatherType
        '
        Me.lblWeatherType.AutoSize = True
        Me.lblWeatherType.Location = New System.Drawing.Point(6, 20)
        Me.lblWeatherType.Name = "lblWeatherType"
        Me.lblWeatherType.Size = New System.Drawing.Size(60, 13)
        Me.lblWeatherType.TabIndex = 60
        Me.lblWeatherType.Text = "Weather: 0"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.scrlEarthSprite3)
        Me.GroupBox2.Controls.Add(Me.lblEarthSprite3)
        Me.GroupBox2.Controls.Add(Me.scrlEarthSprite2)
        Me.GroupBox2.Controls.Add(Me.lblEarthSprite2)
        Me.GroupBox2.Controls.Add(Me.scrlEarthSprite1)
        Me.GroupBox2.Controls.Add(Me.lblEarthSprite1)
        Me.GroupBox2.Controls.Add(Me.scrlEarthType)
        Me.GroupBox2.Controls.Add(Me.lblEarthType)
        Me.GroupBox2.Location = New System.Drawing.Point(343, 159)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(289, 153)
        Me.GroupBox2.TabIndex = 65
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Island Parallax"
        '
        'scrlEarthSprite3
        '
        Me.scrlEarthSprite3.LargeChange = 1
        Me.scrlEarthSprite3.Location = New System.Drawing.Point(6, 123)
        Me.scrlEarthSprite3.Name = "scrlEarthSprite3"
        Me.scrlEarthSprite3.Size = New System.Drawing.Size(280, 16)
        Me.scrlEarthSprite3.TabIndex = 65
        '
        'lblEarthSprite3
        '
        Me.lblEarthSprite3.AutoSize = True
        Me.lblEarthSprite3.Location = New System.Drawing.Point(9, 110)
        Me.lblEarthSprite3.Name = "lblEarthSprite3"
        Me.lblEarthSprite3.Size = New System.Drawing.Size(77, 13)
        Me.lblEarthSprite3.TabIndex = 66
        Me.lblEarthSprite3.Text = "EarthSprite3: 0"
        '
        'scrlEarthSprite2
        '
        Me.scrlEarthSprite2.LargeChange = 1
        Me.scrlEarthSprite2.Location = New System.Drawing.Point(6, 94)
        Me.scrlEarthSprite2.Name = "scrlEarthSprite2"
        Me.scrlEarthSprite2.Size = New System.Drawing.Size(280, 16)
        Me.scrlEarthSprite2.TabIndex = 63
        '
        'lblEarthSprite2
        '
        Me.lblEarthSprite2.AutoSize = True
        Me.lblEarthSprite2.Location = New System.Drawing.Point(9, 81)
        Me.lblEarthSprite2.Name = "lblEarthSprite2"
        Me.lblEarthSprite2.Size = New System.Drawing.Size(77, 13)
        Me.lblEarthSprite2.TabIndex = 64
        Me.lblEarthSprite2.Text = "EarthSprite2: 0"
        '
        'scrlEarthSprite1
        '
        Me.scrlEarthSprite1.LargeChange = 1
        Me.scrlEarthSprite1.Location = New System.Drawing.Point(3, 65)
        Me.scrlEarthSprite1.Name = "scrlEarthSprite1"
        Me.scrlEarthSprite1.Size = New System.Drawing.Size(280, 16)
        Me.scrlEarthSprite1.TabIndex = 61
        '
        'lblEarthSprite1
        '
        Me.lblEarthSprite1.AutoSize = True
        Me.lblEarthSprite1.Location = New System.Drawing.Point(6, 52)
        Me.lblEarthSprite1.Name = "lblEarthSprite1"
        Me.lblEarthSprite1.Size = New System.Drawing.Size(77, 13)
        Me.lblEarthSprite1.TabIndex = 62
        Me.lblEarthSprite1.Text = "EarthSprite1: 0"
        '
        'scrlEarthType
        '
        Me.scrlEarthType.LargeChange = 1
        Me.scrlEarthType.Location = New System.Drawing.Point(3, 33)
        Me.scrlEarthType.Name = "scrlEarthType"
        Me.scrlEarthType.Size = New System.Drawing.Size(280, 16)
        Me.scrlEarthType.TabIndex = 59
        '
        'lblEarthType
        '
        Me.lblEarthType.AutoSize = True
        Me.lblEarthType.Location = New System.Drawing.Point(6, 20)
        Me.lblEarthType.Name = "lblEarthType"
        Me.lblEarthType.Size = New System.Drawing.Size(68, 13)
        Me.lblEarthType.TabIndex = 60
        Me.lblEarthType.Text = "EarthType: 0"
        '
        'cmbWorld
        '
        Me.cmbWorld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWorld.FormattingEnabled = True
        Me.cmbWorld.Items.AddRange(New Object() {"Custom", "32x32", "64x64", "96x96", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13"})
        Me.cmbWorld.Location = New System.Drawing.Point(343, 318)
        Me.cmbWorld.Name = "cmbWorld"
        Me.cmbWorld.Size = New System.Drawing.Size(290, 21)
        Me.cmbWorld.TabIndex = 75
        '
        'frmEditor_MapAnimation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 393)
        Me.Controls.Add(Me.cmbWorld)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.fraMap)
        Me.Controls.Add(Me.lblMapNum)
        Me.Controls.Add(Me.scrlMapNum)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmEditor_MapAnimation"
        Me.Text = "frmEditor_MapAnimation"
        Me.fraMap.ResumeLayout(False)
        Me.fraMap.PerformLayout()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numWeatherRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numWeatherSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents scrlNum As HScrollBar
    Friend WithEvents lblSprite As Label
    Friend WithEvents scrlSprite As HScrollBar
    Friend WithEvents lblMapNum As Label
    Friend WithEvents scrlMapNum As HScrollBar
    Friend WithEvents fraMap As GroupBox
    Friend WithEvents scrlX As HScrollBar
    Friend WithEvents lblX As Label
    Friend WithEvents scrlY As HScrollBar
    Friend WithEvents lblY As Label
    Friend WithEvents chkFrames As CheckBox
    Friend WithEvents chkLayer As CheckBox
    Friend WithEvents chkLoop As CheckBox
    Friend WithEvents chkMapAnimation As CheckBox
    Friend WithEvents scrlYOffset As HScrollBar
    Friend WithEvents lblYOffset As Label
    Friend WithEvents scrlXOffset As HScrollBar
    Friend WithEvents lblXOffset As Label
    Friend WithEvents chkTransport As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblWeatherSpeed As Label
    Friend WithEvents scrlWeatherType As HScrollBar
    Friend WithEvents lblWeatherType As Label
    Friend WithEvents lblWeatherRate As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents scrlEarthSprite2 As HScrollBar
    Friend WithEvents lblEarthSprite2 As Label
    Friend WithEvents scrlEarthSprite1 As HScrollBar
    Friend WithEvents lblEarthSprite1 As Label
    Friend WithEvents scrlEarthType As HScrollBar
    Friend WithEvents lblEarthType As Label
    Friend WithEvents scrlEarthSprite3 As HScrollBar
    Friend WithEvents lblEarthSprite3 As Label
    Friend WithEvents numWeatherSpeed As NumericUpDown
    Friend WithEvents numWeatherRate As NumericUpDown
    Friend WithEvents cmbSize As ComboBox
    Friend WithEvents chkEachSprite As CheckBox
    Friend WithEvents numHeight As NumericUpDown
    Friend WithEvents numWidth As NumericUpDown
    Friend WithEvents cmbWorld As ComboBox
End Class

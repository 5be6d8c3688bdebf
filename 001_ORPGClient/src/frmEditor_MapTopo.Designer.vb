<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_MapTopo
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
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.fraMapTopo = New System.Windows.Forms.GroupBox()
        Me.lblMapTopoLuck = New System.Windows.Forms.Label()
        Me.scrlMapTopoLuck = New System.Windows.Forms.HScrollBar()
        Me.lblMapTopoItemVal = New System.Windows.Forms.Label()
        Me.scrlMapTopoItemVal = New System.Windows.Forms.HScrollBar()
        Me.lblMapTopoItem = New System.Windows.Forms.Label()
        Me.scrlMapTopo = New System.Windows.Forms.HScrollBar()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.lblMapTopoDept = New System.Windows.Forms.Label()
        Me.scrlMapTopoDept = New System.Windows.Forms.HScrollBar()
        Me.cmbItem = New System.Windows.Forms.ComboBox()
        Me.fraMapTopo.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(405, 354)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(120, 28)
        Me.cmdClose.TabIndex = 74
        Me.cmdClose.Text = "Cerrar"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(281, 354)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(120, 28)
        Me.cmdSave.TabIndex = 73
        Me.cmdSave.Text = "Guardar"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(198, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 72
        Me.Label1.Text = "Nombre:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(201, 28)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(315, 20)
        Me.txtName.TabIndex = 71
        '
        'fraMapTopo
        '
        Me.fraMapTopo.Controls.Add(Me.cmbItem)
        Me.fraMapTopo.Controls.Add(Me.lblMapTopoLuck)
        Me.fraMapTopo.Controls.Add(Me.scrlMapTopoLuck)
        Me.fraMapTopo.Controls.Add(Me.lblMapTopoItemVal)
        Me.fraMapTopo.Controls.Add(Me.scrlMapTopoItemVal)
        Me.fraMapTopo.Controls.Add(Me.lblMapTopoItem)
        Me.fraMapTopo.Controls.Add(Me.scrlMapTopo)
        Me.fraMapTopo.Location = New System.Drawing.Point(201, 87)
        Me.fraMapTopo.Name = "fraMapTopo"
        Me.fraMapTopo.Size = New System.Drawing.Size(315, 151)
        Me.fraMapTopo.TabIndex = 70
        Me.fraMapTopo.TabStop = False
        Me.fraMapTopo.Text = "Slot: 0"
        '
        'lblMapTopoLuck
        '
        Me.lblMapTopoLuck.AutoSize = True
        Me.lblMapTopoLuck.Location = New System.Drawing.Point(10, 117)
        Me.lblMapTopoLuck.Name = "lblMapTopoLuck"
        Me.lblMapTopoLuck.Size = New System.Drawing.Size(43, 13)
        Me.lblMapTopoLuck.TabIndex = 55
        Me.lblMapTopoLuck.Text = "Luck: 0"
        '
        'scrlMapTopoLuck
        '
        Me.scrlMapTopoLuck.LargeChange = 1
        Me.scrlMapTopoLuck.Location = New System.Drawing.Point(13, 130)
        Me.scrlMapTopoLuck.Name = "scrlMapTopoLuck"
        Me.scrlMapTopoLuck.Size = New System.Drawing.Size(292, 15)
        Me.scrlMapTopoLuck.TabIndex = 54
        '
        'lblMapTopoItemVal
        '
        Me.lblMapTopoItemVal.AutoSize = True
        Me.lblMapTopoItemVal.Location = New System.Drawing.Point(10, 78)
        Me.lblMapTopoItemVal.Name = "lblMapTopoItemVal"
        Me.lblMapTopoItemVal.Size = New System.Drawing.Size(54, 13)
        Me.lblMapTopoItemVal.TabIndex = 53
        Me.lblMapTopoItemVal.Text = "ItemVal: 0"
        '
        'scrlMapTopoItemVal
        '
        Me.scrlMapTopoItemVal.LargeChange = 1
        Me.scrlMapTopoItemVal.Location = New System.Drawing.Point(13, 91)
        Me.scrlMapTopoItemVal.Name = "scrlMapTopoItemVal"
        Me.scrlMapTopoItemVal.Size = New System.Drawing.Size(292, 15)
        Me.scrlMapTopoItemVal.TabIndex = 52
        '
        'lblMapTopoItem
        '
        Me.lblMapTopoItem.AutoSize = True
        Me.lblMapTopoItem.Location = New System.Drawing.Point(10, 31)
        Me.lblMapTopoItem.Name = "lblMapTopoItem"
        Me.lblMapTopoItem.Size = New System.Drawing.Size(59, 13)
        Me.lblMapTopoItem.TabIndex = 51
        Me.lblMapTopoItem.Text = "Item: None"
        ' The items come before scrlMapTopo's Minimum/Value: under Mono these fire ValueChanged,
        ' whose handler selects an item.
        Me.cmbItem.Items.AddRange(New Object() {"None", "Baddies", "Goodies"})
        '
        'scrlMapTopo
        '
        Me.scrlMapTopo.LargeChange = 1
        Me.scrlMapTopo.Location = New System.Drawing.Point(14, 16)
        Me.scrlMapTopo.Maximum = 10
        ' Mono raises ValueChanged when Minimum passes Value; .NET moves the value silently.
        RemoveHandler Me.scrlMapTopo.ValueChanged, AddressOf scrlMapTopo_Scroll
        Me.scrlMapTopo.Minimum = 1
        AddHandler Me.scrlMapTopo.ValueChanged, AddressOf scrlMapTopo_Scroll
        Me.scrlMapTopo.Name = "scrlMapTopo"
        Me.scrlMapTopo.Size = New System.Drawing.Size(291, 15)
        Me.scrlMapTopo.TabIndex = 11
        Me.scrlMapTopo.Value = 1
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(180, 342)
        Me.lstIndex.TabIndex = 69
        '
        'lblMapTopoDept
        '
        Me.lblMapTopoDept.AutoSize = True
        Me.lblMapTopoDept.Location = New System.Drawing.Point(198, 54)
        Me.lblMapTopoDept.Name = "lblMapTopoDept"
        Me.lblMapTopoDept.Size = New System.Drawing.Size(42, 13)
        Me.lblMapTopoDept.TabIndex = 76
        Me.lblMapTopoDept.Text = "Dept: 0"
        '
        'scrlMapTopoDept
        '
        Me.scrlMapTopoDept.LargeChange = 1
        Me.scrlMapTopoDept.Location = New System.Drawing.Point(201, 67)
        Me.scrlMapTopoDept.Name = "scrlMapTopoDept"
        Me.scrlMapTopoDept.Size = New System.Drawing.Size(292, 15)
        Me.scrlMapTopoDept.TabIndex = 75
        '
        'cmbItem
        '
        Me.cmbItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItem.FormattingEnabled = True
        Me.cmbItem.Location = New System.Drawing.Point(13, 47)
        Me.cmbItem.Name = "cmbItem"
        Me.cmbItem.Size = New System.Drawing.Size(288, 21)
        Me.cmbItem.TabIndex = 78
        '
        'frmEditor_MapTopo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(532, 394)
        Me.Controls.Add(Me.lblMapTopoDept)
        Me.Controls.Add(Me.scrlMapTopoDept)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.fraMapTopo)
        Me.Controls.Add(Me.lstIndex)
        Me.Name = "frmEditor_MapTopo"
        Me.Text = "frmEditor_MapTopo"
        Me.fraMapTopo.ResumeLayout(False)
        Me.fraMapTopo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdSave As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents fraMapTopo As GroupBox
    Friend WithEvents lblMapTopoItemVal As Label
    Friend WithEvents scrlMapTopoItemVal As HScrollBar
    Friend WithEvents lblMapTopoItem As Label
    Friend WithEvents scrlMapTopo As HScrollBar
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents lblMapTopoDept As Label
    Friend WithEvents scrlMapTopoDept As HScrollBar
    Friend WithEvents lblMapTopoLuck As Label
    Friend WithEvents scrlMapTopoLuck As HScrollBar
    Friend WithEvents cmbItem As ComboBox
End Class

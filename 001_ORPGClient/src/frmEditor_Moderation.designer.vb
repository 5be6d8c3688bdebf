<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Moderation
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnDeleteReport = New System.Windows.Forms.Button()
        Me.btnGetReportList = New System.Windows.Forms.Button()
        Me.lstReportList = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnGetOX = New System.Windows.Forms.Button()
        Me.lstOXList = New System.Windows.Forms.ListBox()
        Me.gpbActions = New System.Windows.Forms.GroupBox()
        Me.cmbAction = New System.Windows.Forms.ComboBox()
        Me.txtValor = New System.Windows.Forms.Label()
        Me.numAmount = New System.Windows.Forms.NumericUpDown()
        Me.txtPlayerName = New System.Windows.Forms.TextBox()
        Me.btnDoAction = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gpbActions.SuspendLayout()
        CType(Me.numAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnDeleteReport)
        Me.GroupBox4.Controls.Add(Me.btnGetReportList)
        Me.GroupBox4.Controls.Add(Me.lstReportList)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(213, 363)
        Me.GroupBox4.TabIndex = 145
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Lista de Reportes"
        '
        'btnDeleteReport
        '
        Me.btnDeleteReport.Location = New System.Drawing.Point(6, 318)
        Me.btnDeleteReport.Name = "btnDeleteReport"
        Me.btnDeleteReport.Size = New System.Drawing.Size(200, 39)
        Me.btnDeleteReport.TabIndex = 147
        Me.btnDeleteReport.Text = "Solucionar"
        Me.btnDeleteReport.UseVisualStyleBackColor = True
        '
        'btnGetReportList
        '
        Me.btnGetReportList.Location = New System.Drawing.Point(6, 19)
        Me.btnGetReportList.Name = "btnGetReportList"
        Me.btnGetReportList.Size = New System.Drawing.Size(200, 45)
        Me.btnGetReportList.TabIndex = 146
        Me.btnGetReportList.Text = "Actualizar la Lista de Reportes"
        Me.btnGetReportList.UseVisualStyleBackColor = True
        '
        'lstReportList
        '
        Me.lstReportList.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstReportList.FormattingEnabled = True
        Me.lstReportList.ItemHeight = 17
        Me.lstReportList.Items.AddRange(New Object() {"01"})
        Me.lstReportList.Location = New System.Drawing.Point(6, 70)
        Me.lstReportList.Name = "lstReportList"
        Me.lstReportList.Size = New System.Drawing.Size(200, 242)
        Me.lstReportList.TabIndex = 143
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnGetOX)
        Me.GroupBox1.Controls.Add(Me.lstOXList)
        Me.GroupBox1.Location = New System.Drawing.Point(231, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(533, 354)
        Me.GroupBox1.TabIndex = 146
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Evento de Preguntas (O/X)"
        '
        'btnGetOX
        '
        Me.btnGetOX.Location = New System.Drawing.Point(6, 19)
        Me.btnGetOX.Name = "btnGetOX"
        Me.btnGetOX.Size = New System.Drawing.Size(521, 45)
        Me.btnGetOX.TabIndex = 146
        Me.btnGetOX.Text = "Actualizar Lista OX"
        Me.btnGetOX.UseVisualStyleBackColor = True
        '
        'lstOXList
        '
        Me.lstOXList.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOXList.FormattingEnabled = True
        Me.lstOXList.ItemHeight = 17
        Me.lstOXList.Items.AddRange(New Object() {"01"})
        Me.lstOXList.Location = New System.Drawing.Point(6, 70)
        Me.lstOXList.Name = "lstOXList"
        Me.lstOXList.Size = New System.Drawing.Size(521, 276)
        Me.lstOXList.TabIndex = 143
        '
        'gpbActions
        '
        Me.gpbActions.Controls.Add(Me.cmbAction)
        Me.gpbActions.Controls.Add(Me.txtValor)
        Me.gpbActions.Controls.Add(Me.numAmount)
        Me.gpbActions.Controls.Add(Me.txtPlayerName)
        Me.gpbActions.Controls.Add(Me.btnDoAction)
        Me.gpbActions.Controls.Add(Me.Label2)
        Me.gpbActions.Location = New System.Drawing.Point(231, 367)
        Me.gpbActions.Name = "gpbActions"
        Me.gpbActions.Size = New System.Drawing.Size(533, 113)
        Me.gpbActions.TabIndex = 147
        Me.gpbActions.TabStop = False
        Me.gpbActions.Text = "Acciones"
        '
        'cmbAction
        '
        Me.cmbAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAction.FormattingEnabled = True
        Me.cmbAction.Items.AddRange(New Object() {"Ir hacia el Jugador", "Traer al Jugador", "Enviar a la Carcel", "Silenciar Jugador", "Remover Item"})
        Me.cmbAction.Location = New System.Drawing.Point(6, 56)
        Me.cmbAction.Name = "cmbAction"
        Me.cmbAction.Size = New System.Drawing.Size(276, 21)
        Me.cmbAction.TabIndex = 147
        '
        'txtValor
        '
        Me.txtValor.AutoSize = True
        Me.txtValor.Location = New System.Drawing.Point(125, 16)
        Me.txtValor.Name = "txtValor"
        Me.txtValor.Size = New System.Drawing.Size(31, 13)
        Me.txtValor.TabIndex = 40
        Me.txtValor.Text = "Valor"
        '
        'numAmount
        '
        Me.numAmount.Location = New System.Drawing.Point(128, 30)
        Me.numAmount.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numAmount.Name = "numAmount"
        Me.numAmount.Size = New System.Drawing.Size(68, 20)
        Me.numAmount.TabIndex = 39
        '
        'txtPlayerName
        '
        Me.txtPlayerName.Location = New System.Drawing.Point(6, 30)
        Me.txtPlayerName.Name = "txtPlayerName"
        Me.txtPlayerName.Size = New System.Drawing.Size(116, 20)
        Me.txtPlayerName.TabIndex = 37
        '
        'btnDoAction
        '
        Me.btnDoAction.Location = New System.Drawing.Point(6, 80)
        Me.btnDoAction.Name = "btnDoAction"
        Me.btnDoAction.Size = New System.Drawing.Size(276, 25)
        Me.btnDoAction.TabIndex = 38
        Me.btnDoAction.Text = "Enviar"
        Me.btnDoAction.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Nombre"
        '
        'frmEditor_Moderation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(771, 487)
        Me.Controls.Add(Me.gpbActions)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Name = "frmEditor_Moderation"
        Me.Text = "frmModeration"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.gpbActions.ResumeLayout(False)
        Me.gpbActions.PerformLayout()
        CType(Me.numAmount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents lstReportList As ListBox
    Friend WithEvents btnGetReportList As Button
    Friend WithEvents btnDeleteReport As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnGetOX As Button
    Friend WithEvents lstOXList As ListBox
    Friend WithEvents gpbActions As GroupBox
    Friend WithEvents txtValor As Label
    Friend WithEvents numAmount As NumericUpDown
    Friend WithEvents txtPlayerName As TextBox
    Friend WithEvents btnDoAction As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbAction As ComboBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor_Staff
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.gpbTranslator = New System.Windows.Forms.GroupBox()
        Me.optEspañol = New System.Windows.Forms.RadioButton()
        Me.optIngles = New System.Windows.Forms.RadioButton()
        Me.btnOpenLanguageEditor = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblDialogType = New System.Windows.Forms.Label()
        Me.lblDialogNpc = New System.Windows.Forms.Label()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.txtOriginalEndDialog = New System.Windows.Forms.TextBox()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnExportEN = New System.Windows.Forms.Button()
        Me.btnReloadDialog = New System.Windows.Forms.Button()
        Me.btnPreEndDialog = New System.Windows.Forms.Button()
        Me.btnPreStartDialog = New System.Windows.Forms.Button()
        Me.btnSaveDialog = New System.Windows.Forms.Button()
        Me.btnClearDialog = New System.Windows.Forms.Button()
        Me.txtStartDialog = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtOriginalDialog = New System.Windows.Forms.TextBox()
        Me.txtEndDialog = New System.Windows.Forms.TextBox()
        Me.cmbSelDialog = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.gpbSound = New System.Windows.Forms.GroupBox()
        Me.optSoundDie = New System.Windows.Forms.RadioButton()
        Me.optSoundAttack = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbSoundNpc = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnSoundPlay = New System.Windows.Forms.Button()
        Me.cmbSoundSel = New System.Windows.Forms.ComboBox()
        Me.scrlSoundReload = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnArtApplyPaperdoll = New System.Windows.Forms.Button()
        Me.cmbArtPaperdoll = New System.Windows.Forms.ComboBox()
        Me.gpbArt = New System.Windows.Forms.GroupBox()
        Me.btnArtTextures = New System.Windows.Forms.Button()
        Me.numArtSprite = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbArtType = New System.Windows.Forms.ComboBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.gpbWiki = New System.Windows.Forms.GroupBox()
        Me.btnWikiNpcExport = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmbWikiRecipe = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbWikiNpc = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbWikiItem = New System.Windows.Forms.ComboBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblStatSeven = New System.Windows.Forms.Label()
        Me.lblStatSix = New System.Windows.Forms.Label()
        Me.lblStatFive = New System.Windows.Forms.Label()
        Me.lblStatFour = New System.Windows.Forms.Label()
        Me.lblStatThree = New System.Windows.Forms.Label()
        Me.lblStatTwo = New System.Windows.Forms.Label()
        Me.lblStatOne = New System.Windows.Forms.Label()
        Me.pgbDayTwo = New System.Windows.Forms.ProgressBar()
        Me.pgbDayOne = New System.Windows.Forms.ProgressBar()
        Me.pgbDayThree = New System.Windows.Forms.ProgressBar()
        Me.pgbDayFour = New System.Windows.Forms.ProgressBar()
        Me.lblDaySeven = New System.Windows.Forms.Label()
        Me.pgbDayFive = New System.Windows.Forms.ProgressBar()
        Me.lblDaySix = New System.Windows.Forms.Label()
        Me.pgbDaySix = New System.Windows.Forms.ProgressBar()
        Me.lblDayFive = New System.Windows.Forms.Label()
        Me.pgbDaySeven = New System.Windows.Forms.ProgressBar()
        Me.lblDayFour = New System.Windows.Forms.Label()
        Me.lblDayOne = New System.Windows.Forms.Label()
        Me.lblDayThree = New System.Windows.Forms.Label()
        Me.lblDayTwo = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.btnGetStats = New System.Windows.Forms.Button()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.cmbStatsType = New System.Windows.Forms.ComboBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.gpbTranslator.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.gpbSound.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.gpbArt.SuspendLayout()
        CType(Me.numArtSprite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.gpbWiki.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1042, 426)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.gpbTranslator)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1034, 400)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Traducción"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'gpbTranslator
        '
        Me.gpbTranslator.Controls.Add(Me.optEspañol)
        Me.gpbTranslator.Controls.Add(Me.optIngles)
        Me.gpbTranslator.Controls.Add(Me.btnOpenLanguageEditor)
        Me.gpbTranslator.Controls.Add(Me.Label2)
        Me.gpbTranslator.Controls.Add(Me.GroupBox2)
        Me.gpbTranslator.Controls.Add(Me.lstIndex)
        Me.gpbTranslator.Controls.Add(Me.txtOriginalEndDialog)
        Me.gpbTranslator.Controls.Add(Me.txtSearch)
        Me.gpbTranslator.Controls.Add(Me.GroupBox1)
        Me.gpbTranslator.Controls.Add(Me.txtStartDialog)
        Me.gpbTranslator.Controls.Add(Me.Label3)
        Me.gpbTranslator.Controls.Add(Me.txtOriginalDialog)
        Me.gpbTranslator.Controls.Add(Me.txtEndDialog)
        Me.gpbTranslator.Controls.Add(Me.cmbSelDialog)
        Me.gpbTranslator.Controls.Add(Me.Label1)
        Me.gpbTranslator.Controls.Add(Me.Label5)
        Me.gpbTranslator.Location = New System.Drawing.Point(6, 6)
        Me.gpbTranslator.Name = "gpbTranslator"
        Me.gpbTranslator.Size = New System.Drawing.Size(1022, 388)
        Me.gpbTranslator.TabIndex = 133
        Me.gpbTranslator.TabStop = False
        Me.gpbTranslator.Text = "Información de la misión"
        '
        'optEspañol
        '
        Me.optEspañol.AutoSize = True
        Me.optEspañol.Checked = True
        Me.optEspañol.Location = New System.Drawing.Point(541, 49)
        Me.optEspañol.Name = "optEspañol"
        Me.optEspañol.Size = New System.Drawing.Size(63, 17)
        Me.optEspañol.TabIndex = 135
        Me.optEspañol.TabStop = True
        Me.optEspañol.Text = "Español"
        Me.optEspañol.UseVisualStyleBackColor = True
        '
        'optIngles
        '
        Me.optIngles.AutoSize = True
        Me.optIngles.Location = New System.Drawing.Point(610, 49)
        Me.optIngles.Name = "optIngles"
        Me.optIngles.Size = New System.Drawing.Size(53, 17)
        Me.optIngles.TabIndex = 134
        Me.optIngles.Text = "Ingles"
        Me.optIngles.UseVisualStyleBackColor = True
        '
        'btnOpenLanguageEditor
        '
        Me.btnOpenLanguageEditor.Location = New System.Drawing.Point(873, 72)
        Me.btnOpenLanguageEditor.Name = "btnOpenLanguageEditor"
        Me.btnOpenLanguageEditor.Size = New System.Drawing.Size(106, 28)
        Me.btnOpenLanguageEditor.TabIndex = 133
        Me.btnOpenLanguageEditor.Text = "Editor Lenguaje"
        Me.btnOpenLanguageEditor.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 87
        Me.Label2.Text = "Buscar"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblName)
        Me.GroupBox2.Controls.Add(Me.lblDialogType)
        Me.GroupBox2.Controls.Add(Me.lblDialogNpc)
        Me.GroupBox2.Location = New System.Drawing.Point(195, 294)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(333, 80)
        Me.GroupBox2.TabIndex = 132
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Información de la misión"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(6, 59)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(67, 13)
        Me.lblName.TabIndex = 133
        Me.lblName.Text = "Name: None"
        '
        'lblDialogType
        '
        Me.lblDialogType.AutoSize = True
        Me.lblDialogType.Location = New System.Drawing.Point(6, 36)
        Me.lblDialogType.Name = "lblDialogType"
        Me.lblDialogType.Size = New System.Drawing.Size(74, 13)
        Me.lblDialogType.TabIndex = 132
        Me.lblDialogType.Text = "Tipo: Ninguno"
        '
        'lblDialogNpc
        '
        Me.lblDialogNpc.AutoSize = True
        Me.lblDialogNpc.Location = New System.Drawing.Point(6, 16)
        Me.lblDialogNpc.Name = "lblDialogNpc"
        Me.lblDialogNpc.Size = New System.Drawing.Size(105, 13)
        Me.lblDialogNpc.TabIndex = 131
        Me.lblDialogNpc.Text = "Encargado: Ninguno"
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(9, 58)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(180, 316)
        Me.lstIndex.TabIndex = 5
        '
        'txtOriginalEndDialog
        '
        Me.txtOriginalEndDialog.Location = New System.Drawing.Point(534, 72)
        Me.txtOriginalEndDialog.MaxLength = 1250
        Me.txtOriginalEndDialog.Multiline = True
        Me.txtOriginalEndDialog.Name = "txtOriginalEndDialog"
        Me.txtOriginalEndDialog.Size = New System.Drawing.Size(333, 100)
        Me.txtOriginalEndDialog.TabIndex = 130
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(9, 32)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(180, 20)
        Me.txtSearch.TabIndex = 71
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnExportEN)
        Me.GroupBox1.Controls.Add(Me.btnReloadDialog)
        Me.GroupBox1.Controls.Add(Me.btnPreEndDialog)
        Me.GroupBox1.Controls.Add(Me.btnPreStartDialog)
        Me.GroupBox1.Controls.Add(Me.btnSaveDialog)
        Me.GroupBox1.Controls.Add(Me.btnClearDialog)
        Me.GroupBox1.Location = New System.Drawing.Point(534, 294)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(385, 85)
        Me.GroupBox1.TabIndex = 129
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Botones de Control"
        '
        'btnExportEN
        '
        Me.btnExportEN.Location = New System.Drawing.Point(179, 21)
        Me.btnExportEN.Name = "btnExportEN"
        Me.btnExportEN.Size = New System.Drawing.Size(85, 28)
        Me.btnExportEN.TabIndex = 134
        Me.btnExportEN.Text = "Exportar"
        Me.btnExportEN.UseVisualStyleBackColor = True
        '
        'btnReloadDialog
        '
        Me.btnReloadDialog.Location = New System.Drawing.Point(179, 51)
        Me.btnReloadDialog.Name = "btnReloadDialog"
        Me.btnReloadDialog.Size = New System.Drawing.Size(85, 28)
        Me.btnReloadDialog.TabIndex = 4
        Me.btnReloadDialog.Text = "Re-cargar"
        Me.btnReloadDialog.UseVisualStyleBackColor = True
        '
        'btnPreEndDialog
        '
        Me.btnPreEndDialog.Location = New System.Drawing.Point(93, 21)
        Me.btnPreEndDialog.Name = "btnPreEndDialog"
        Me.btnPreEndDialog.Size = New System.Drawing.Size(85, 28)
        Me.btnPreEndDialog.TabIndex = 3
        Me.btnPreEndDialog.Text = "Prev. Final"
        Me.btnPreEndDialog.UseVisualStyleBackColor = True
        '
        'btnPreStartDialog
        '
        Me.btnPreStartDialog.Location = New System.Drawing.Point(7, 21)
        Me.btnPreStartDialog.Name = "btnPreStartDialog"
        Me.btnPreStartDialog.Size = New System.Drawing.Size(85, 28)
        Me.btnPreStartDialog.TabIndex = 2
        Me.btnPreStartDialog.Text = "Prev. Inicial"
        Me.btnPreStartDialog.UseVisualStyleBackColor = True
        '
        'btnSaveDialog
        '
        Me.btnSaveDialog.Location = New System.Drawing.Point(7, 51)
        Me.btnSaveDialog.Name = "btnSaveDialog"
        Me.btnSaveDialog.Size = New System.Drawing.Size(85, 28)
        Me.btnSaveDialog.TabIndex = 1
        Me.btnSaveDialog.Text = "Guardar"
        Me.btnSaveDialog.UseVisualStyleBackColor = True
        '
        'btnClearDialog
        '
        Me.btnClearDialog.Location = New System.Drawing.Point(93, 51)
        Me.btnClearDialog.Name = "btnClearDialog"
        Me.btnClearDialog.Size = New System.Drawing.Size(85, 28)
        Me.btnClearDialog.TabIndex = 0
        Me.btnClearDialog.Text = "Limpiar"
        Me.btnClearDialog.UseVisualStyleBackColor = True
        '
        'txtStartDialog
        '
        Me.txtStartDialog.Location = New System.Drawing.Point(195, 191)
        Me.txtStartDialog.MaxLength = 1250
        Me.txtStartDialog.Multiline = True
        Me.txtStartDialog.Name = "txtStartDialog"
        Me.txtStartDialog.Size = New System.Drawing.Size(333, 103)
        Me.txtStartDialog.TabIndex = 105
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(531, 175)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 128
        Me.Label3.Text = "Dialogo final:"
        '
        'txtOriginalDialog
        '
        Me.txtOriginalDialog.Location = New System.Drawing.Point(195, 72)
        Me.txtOriginalDialog.MaxLength = 1250
        Me.txtOriginalDialog.Multiline = True
        Me.txtOriginalDialog.Name = "txtOriginalDialog"
        Me.txtOriginalDialog.Size = New System.Drawing.Size(333, 100)
        Me.txtOriginalDialog.TabIndex = 103
        '
        'txtEndDialog
        '
        Me.txtEndDialog.Location = New System.Drawing.Point(534, 191)
        Me.txtEndDialog.MaxLength = 1250
        Me.txtEndDialog.Multiline = True
        Me.txtEndDialog.Name = "txtEndDialog"
        Me.txtEndDialog.Size = New System.Drawing.Size(333, 103)
        Me.txtEndDialog.TabIndex = 127
        '
        'cmbSelDialog
        '
        Me.cmbSelDialog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelDialog.FormattingEnabled = True
        Me.cmbSelDialog.Items.AddRange(New Object() {"Default"})
        Me.cmbSelDialog.Location = New System.Drawing.Point(195, 46)
        Me.cmbSelDialog.Name = "cmbSelDialog"
        Me.cmbSelDialog.Size = New System.Drawing.Size(333, 21)
        Me.cmbSelDialog.TabIndex = 104
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(192, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 126
        Me.Label1.Text = "Dialogo original:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(192, 175)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 125
        Me.Label5.Text = "Dialogo inicial:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.gpbSound)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1034, 400)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Sonido"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'gpbSound
        '
        Me.gpbSound.Controls.Add(Me.optSoundDie)
        Me.gpbSound.Controls.Add(Me.optSoundAttack)
        Me.gpbSound.Controls.Add(Me.Label8)
        Me.gpbSound.Controls.Add(Me.cmbSoundNpc)
        Me.gpbSound.Controls.Add(Me.Label7)
        Me.gpbSound.Controls.Add(Me.btnSoundPlay)
        Me.gpbSound.Controls.Add(Me.cmbSoundSel)
        Me.gpbSound.Controls.Add(Me.scrlSoundReload)
        Me.gpbSound.Location = New System.Drawing.Point(6, 6)
        Me.gpbSound.Name = "gpbSound"
        Me.gpbSound.Size = New System.Drawing.Size(265, 153)
        Me.gpbSound.TabIndex = 135
        Me.gpbSound.TabStop = False
        Me.gpbSound.Text = "Animación"
        '
        'optSoundDie
        '
        Me.optSoundDie.AutoSize = True
        Me.optSoundDie.Location = New System.Drawing.Point(83, 58)
        Me.optSoundDie.Name = "optSoundDie"
        Me.optSoundDie.Size = New System.Drawing.Size(60, 17)
        Me.optSoundDie.TabIndex = 131
        Me.optSoundDie.TabStop = True
        Me.optSoundDie.Text = "Al Morir"
        Me.optSoundDie.UseVisualStyleBackColor = True
        '
        'optSoundAttack
        '
        Me.optSoundAttack.AutoSize = True
        Me.optSoundAttack.Checked = True
        Me.optSoundAttack.Location = New System.Drawing.Point(9, 58)
        Me.optSoundAttack.Name = "optSoundAttack"
        Me.optSoundAttack.Size = New System.Drawing.Size(68, 17)
        Me.optSoundAttack.TabIndex = 130
        Me.optSoundAttack.TabStop = True
        Me.optSoundAttack.Text = "Al Atacar"
        Me.optSoundAttack.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 13)
        Me.Label8.TabIndex = 129
        Me.Label8.Text = "Enemigo:"
        '
        'cmbSoundNpc
        '
        Me.cmbSoundNpc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSoundNpc.FormattingEnabled = True
        Me.cmbSoundNpc.Items.AddRange(New Object() {"Default"})
        Me.cmbSoundNpc.Location = New System.Drawing.Point(9, 31)
        Me.cmbSoundNpc.Name = "cmbSoundNpc"
        Me.cmbSoundNpc.Size = New System.Drawing.Size(248, 21)
        Me.cmbSoundNpc.TabIndex = 128
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 75)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 127
        Me.Label7.Text = "Sonido:"
        '
        'btnSoundPlay
        '
        Me.btnSoundPlay.Location = New System.Drawing.Point(9, 118)
        Me.btnSoundPlay.Name = "btnSoundPlay"
        Me.btnSoundPlay.Size = New System.Drawing.Size(85, 28)
        Me.btnSoundPlay.TabIndex = 106
        Me.btnSoundPlay.Text = "Reproducir"
        Me.btnSoundPlay.UseVisualStyleBackColor = True
        '
        'cmbSoundSel
        '
        Me.cmbSoundSel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSoundSel.FormattingEnabled = True
        Me.cmbSoundSel.Items.AddRange(New Object() {"Default"})
        Me.cmbSoundSel.Location = New System.Drawing.Point(9, 91)
        Me.cmbSoundSel.Name = "cmbSoundSel"
        Me.cmbSoundSel.Size = New System.Drawing.Size(248, 21)
        Me.cmbSoundSel.TabIndex = 105
        '
        'scrlSoundReload
        '
        Me.scrlSoundReload.Location = New System.Drawing.Point(172, 118)
        Me.scrlSoundReload.Name = "scrlSoundReload"
        Me.scrlSoundReload.Size = New System.Drawing.Size(85, 28)
        Me.scrlSoundReload.TabIndex = 3
        Me.scrlSoundReload.Text = "Recargar"
        Me.scrlSoundReload.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Controls.Add(Me.gpbArt)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1034, 400)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Art"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(4, 147)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(788, 13)
        Me.Label14.TabIndex = 138
        Me.Label14.Text = "Para empezar a probar Paperdolls, primero debes cargar las texturas, despues apli" & _
    "car una a un equipo en el juego, recuerda que debes tener equipado el tipo de it" & _
    "em."
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnArtApplyPaperdoll)
        Me.GroupBox5.Controls.Add(Me.cmbArtPaperdoll)
        Me.GroupBox5.Location = New System.Drawing.Point(278, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(266, 81)
        Me.GroupBox5.TabIndex = 137
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Paperdoll"
        '
        'btnArtApplyPaperdoll
        '
        Me.btnArtApplyPaperdoll.Location = New System.Drawing.Point(9, 46)
        Me.btnArtApplyPaperdoll.Name = "btnArtApplyPaperdoll"
        Me.btnArtApplyPaperdoll.Size = New System.Drawing.Size(248, 28)
        Me.btnArtApplyPaperdoll.TabIndex = 131
        Me.btnArtApplyPaperdoll.Text = "Aplicar Paperdoll"
        Me.btnArtApplyPaperdoll.UseVisualStyleBackColor = True
        '
        'cmbArtPaperdoll
        '
        Me.cmbArtPaperdoll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbArtPaperdoll.FormattingEnabled = True
        Me.cmbArtPaperdoll.Items.AddRange(New Object() {"Ninguno", "Icon", "Paperdoll"})
        Me.cmbArtPaperdoll.Location = New System.Drawing.Point(9, 19)
        Me.cmbArtPaperdoll.Name = "cmbArtPaperdoll"
        Me.cmbArtPaperdoll.Size = New System.Drawing.Size(248, 21)
        Me.cmbArtPaperdoll.TabIndex = 105
        '
        'gpbArt
        '
        Me.gpbArt.Controls.Add(Me.btnArtTextures)
        Me.gpbArt.Controls.Add(Me.numArtSprite)
        Me.gpbArt.Controls.Add(Me.Label6)
        Me.gpbArt.Controls.Add(Me.Label4)
        Me.gpbArt.Controls.Add(Me.cmbArtType)
        Me.gpbArt.Location = New System.Drawing.Point(6, 6)
        Me.gpbArt.Name = "gpbArt"
        Me.gpbArt.Size = New System.Drawing.Size(266, 138)
        Me.gpbArt.TabIndex = 136
        Me.gpbArt.TabStop = False
        Me.gpbArt.Text = "Animación"
        '
        'btnArtTextures
        '
        Me.btnArtTextures.Location = New System.Drawing.Point(9, 97)
        Me.btnArtTextures.Name = "btnArtTextures"
        Me.btnArtTextures.Size = New System.Drawing.Size(248, 28)
        Me.btnArtTextures.TabIndex = 130
        Me.btnArtTextures.Text = "Cargar Texturas"
        Me.btnArtTextures.UseVisualStyleBackColor = True
        '
        'numArtSprite
        '
        Me.numArtSprite.Location = New System.Drawing.Point(9, 71)
        Me.numArtSprite.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.numArtSprite.Name = "numArtSprite"
        Me.numArtSprite.Size = New System.Drawing.Size(248, 20)
        Me.numArtSprite.TabIndex = 129
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 55)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 13)
        Me.Label6.TabIndex = 128
        Me.Label6.Text = "Sprite:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 127
        Me.Label4.Text = "Tipo:"
        '
        'cmbArtType
        '
        Me.cmbArtType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbArtType.FormattingEnabled = True
        Me.cmbArtType.Items.AddRange(New Object() {"Ninguno", "Icon", "Paperdoll"})
        Me.cmbArtType.Location = New System.Drawing.Point(9, 31)
        Me.cmbArtType.Name = "cmbArtType"
        Me.cmbArtType.Size = New System.Drawing.Size(248, 21)
        Me.cmbArtType.TabIndex = 105
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.gpbWiki)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1034, 400)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Wiki"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'gpbWiki
        '
        Me.gpbWiki.Controls.Add(Me.btnWikiNpcExport)
        Me.gpbWiki.Controls.Add(Me.Label11)
        Me.gpbWiki.Controls.Add(Me.cmbWikiRecipe)
        Me.gpbWiki.Controls.Add(Me.Label9)
        Me.gpbWiki.Controls.Add(Me.cmbWikiNpc)
        Me.gpbWiki.Controls.Add(Me.Label10)
        Me.gpbWiki.Controls.Add(Me.cmbWikiItem)
        Me.gpbWiki.Location = New System.Drawing.Point(6, 6)
        Me.gpbWiki.Name = "gpbWiki"
        Me.gpbWiki.Size = New System.Drawing.Size(485, 150)
        Me.gpbWiki.TabIndex = 137
        Me.gpbWiki.TabStop = False
        Me.gpbWiki.Text = "Wiki"
        '
        'btnWikiNpcExport
        '
        Me.btnWikiNpcExport.Location = New System.Drawing.Point(276, 24)
        Me.btnWikiNpcExport.Name = "btnWikiNpcExport"
        Me.btnWikiNpcExport.Size = New System.Drawing.Size(106, 28)
        Me.btnWikiNpcExport.TabIndex = 134
        Me.btnWikiNpcExport.Text = "NPC Export"
        Me.btnWikiNpcExport.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(9, 92)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 13)
        Me.Label11.TabIndex = 131
        Me.Label11.Text = "Recipe:"
        '
        'cmbWikiRecipe
        '
        Me.cmbWikiRecipe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWikiRecipe.FormattingEnabled = True
        Me.cmbWikiRecipe.Items.AddRange(New Object() {"Ninguno", "Icono"})
        Me.cmbWikiRecipe.Location = New System.Drawing.Point(12, 108)
        Me.cmbWikiRecipe.Name = "cmbWikiRecipe"
        Me.cmbWikiRecipe.Size = New System.Drawing.Size(248, 21)
        Me.cmbWikiRecipe.TabIndex = 130
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 52)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(30, 13)
        Me.Label9.TabIndex = 129
        Me.Label9.Text = "Npc:"
        '
        'cmbWikiNpc
        '
        Me.cmbWikiNpc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWikiNpc.FormattingEnabled = True
        Me.cmbWikiNpc.Items.AddRange(New Object() {"Ninguno", "Icono"})
        Me.cmbWikiNpc.Location = New System.Drawing.Point(11, 68)
        Me.cmbWikiNpc.Name = "cmbWikiNpc"
        Me.cmbWikiNpc.Size = New System.Drawing.Size(248, 21)
        Me.cmbWikiNpc.TabIndex = 128
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(30, 13)
        Me.Label10.TabIndex = 127
        Me.Label10.Text = "Item:"
        '
        'cmbWikiItem
        '
        Me.cmbWikiItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWikiItem.FormattingEnabled = True
        Me.cmbWikiItem.Items.AddRange(New Object() {"Ninguno", "Icono"})
        Me.cmbWikiItem.Location = New System.Drawing.Point(9, 31)
        Me.cmbWikiItem.Name = "cmbWikiItem"
        Me.cmbWikiItem.Size = New System.Drawing.Size(248, 21)
        Me.cmbWikiItem.TabIndex = 105
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox3)
        Me.TabPage5.Controls.Add(Me.Label13)
        Me.TabPage5.Controls.Add(Me.Label12)
        Me.TabPage5.Controls.Add(Me.dtpTo)
        Me.TabPage5.Controls.Add(Me.btnGetStats)
        Me.TabPage5.Controls.Add(Me.dtpFrom)
        Me.TabPage5.Controls.Add(Me.cmbStatsType)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(1034, 400)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Estadisticas"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblStatSeven)
        Me.GroupBox3.Controls.Add(Me.lblStatSix)
        Me.GroupBox3.Controls.Add(Me.lblStatFive)
        Me.GroupBox3.Controls.Add(Me.lblStatFour)
        Me.GroupBox3.Controls.Add(Me.lblStatThree)
        Me.GroupBox3.Controls.Add(Me.lblStatTwo)
        Me.GroupBox3.Controls.Add(Me.lblStatOne)
        Me.GroupBox3.Controls.Add(Me.pgbDayTwo)
        Me.GroupBox3.Controls.Add(Me.pgbDayOne)
        Me.GroupBox3.Controls.Add(Me.pgbDayThree)
        Me.GroupBox3.Controls.Add(Me.pgbDayFour)
        Me.GroupBox3.Controls.Add(Me.lblDaySeven)
        Me.GroupBox3.Controls.Add(Me.pgbDayFive)
        Me.GroupBox3.Controls.Add(Me.lblDaySix)
        Me.GroupBox3.Controls.Add(Me.pgbDaySix)
        Me.GroupBox3.Controls.Add(Me.lblDayFive)
        Me.GroupBox3.Controls.Add(Me.pgbDaySeven)
        Me.GroupBox3.Controls.Add(Me.lblDayFour)
        Me.GroupBox3.Controls.Add(Me.lblDayOne)
        Me.GroupBox3.Controls.Add(Me.lblDayThree)
        Me.GroupBox3.Controls.Add(Me.lblDayTwo)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 79)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(406, 318)
        Me.GroupBox3.TabIndex = 142
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Información de la misión"
        '
        'lblStatSeven
        '
        Me.lblStatSeven.AutoSize = True
        Me.lblStatSeven.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStatSeven.Location = New System.Drawing.Point(350, 273)
        Me.lblStatSeven.Name = "lblStatSeven"
        Me.lblStatSeven.Size = New System.Drawing.Size(37, 13)
        Me.lblStatSeven.TabIndex = 143
        Me.lblStatSeven.Text = "0: 000"
        Me.lblStatSeven.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStatSix
        '
        Me.lblStatSix.AutoSize = True
        Me.lblStatSix.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStatSix.Location = New System.Drawing.Point(350, 229)
        Me.lblStatSix.Name = "lblStatSix"
        Me.lblStatSix.Size = New System.Drawing.Size(37, 13)
        Me.lblStatSix.TabIndex = 143
        Me.lblStatSix.Text = "0: 000"
        Me.lblStatSix.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStatFive
        '
        Me.lblStatFive.AutoSize = True
        Me.lblStatFive.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStatFive.Location = New System.Drawing.Point(350, 187)
        Me.lblStatFive.Name = "lblStatFive"
        Me.lblStatFive.Size = New System.Drawing.Size(37, 13)
        Me.lblStatFive.TabIndex = 143
        Me.lblStatFive.Text = "0: 000"
        Me.lblStatFive.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStatFour
        '
        Me.lblStatFour.AutoSize = True
        Me.lblStatFour.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStatFour.Location = New System.Drawing.Point(350, 145)
        Me.lblStatFour.Name = "lblStatFour"
        Me.lblStatFour.Size = New System.Drawing.Size(37, 13)
        Me.lblStatFour.TabIndex = 142
        Me.lblStatFour.Text = "0: 000"
        Me.lblStatFour.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStatThree
        '
        Me.lblStatThree.AutoSize = True
        Me.lblStatThree.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStatThree.Location = New System.Drawing.Point(350, 103)
        Me.lblStatThree.Name = "lblStatThree"
        Me.lblStatThree.Size = New System.Drawing.Size(37, 13)
        Me.lblStatThree.TabIndex = 141
        Me.lblStatThree.Text = "0: 000"
        Me.lblStatThree.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStatTwo
        '
        Me.lblStatTwo.AutoSize = True
        Me.lblStatTwo.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStatTwo.Location = New System.Drawing.Point(350, 61)
        Me.lblStatTwo.Name = "lblStatTwo"
        Me.lblStatTwo.Size = New System.Drawing.Size(37, 13)
        Me.lblStatTwo.TabIndex = 140
        Me.lblStatTwo.Text = "0: 000"
        Me.lblStatTwo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStatOne
        '
        Me.lblStatOne.AutoSize = True
        Me.lblStatOne.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStatOne.Location = New System.Drawing.Point(350, 19)
        Me.lblStatOne.Name = "lblStatOne"
        Me.lblStatOne.Size = New System.Drawing.Size(37, 13)
        Me.lblStatOne.TabIndex = 139
        Me.lblStatOne.Text = "0: 000"
        Me.lblStatOne.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pgbDayTwo
        '
        Me.pgbDayTwo.Location = New System.Drawing.Point(15, 77)
        Me.pgbDayTwo.Name = "pgbDayTwo"
        Me.pgbDayTwo.Size = New System.Drawing.Size(372, 23)
        Me.pgbDayTwo.TabIndex = 1
        '
        'pgbDayOne
        '
        Me.pgbDayOne.Location = New System.Drawing.Point(15, 35)
        Me.pgbDayOne.Name = "pgbDayOne"
        Me.pgbDayOne.Size = New System.Drawing.Size(372, 23)
        Me.pgbDayOne.TabIndex = 0
        '
        'pgbDayThree
        '
        Me.pgbDayThree.Location = New System.Drawing.Point(15, 119)
        Me.pgbDayThree.Name = "pgbDayThree"
        Me.pgbDayThree.Size = New System.Drawing.Size(372, 23)
        Me.pgbDayThree.TabIndex = 2
        '
        'pgbDayFour
        '
        Me.pgbDayFour.Location = New System.Drawing.Point(15, 161)
        Me.pgbDayFour.Name = "pgbDayFour"
        Me.pgbDayFour.Size = New System.Drawing.Size(372, 23)
        Me.pgbDayFour.TabIndex = 3
        '
        'lblDaySeven
        '
        Me.lblDaySeven.AutoSize = True
        Me.lblDaySeven.Location = New System.Drawing.Point(12, 273)
        Me.lblDaySeven.Name = "lblDaySeven"
        Me.lblDaySeven.Size = New System.Drawing.Size(37, 13)
        Me.lblDaySeven.TabIndex = 138
        Me.lblDaySeven.Text = "0: 000"
        '
        'pgbDayFive
        '
        Me.pgbDayFive.Location = New System.Drawing.Point(15, 203)
        Me.pgbDayFive.Name = "pgbDayFive"
        Me.pgbDayFive.Size = New System.Drawing.Size(372, 23)
        Me.pgbDayFive.TabIndex = 4
        '
        'lblDaySix
        '
        Me.lblDaySix.AutoSize = True
        Me.lblDaySix.Location = New System.Drawing.Point(12, 229)
        Me.lblDaySix.Name = "lblDaySix"
        Me.lblDaySix.Size = New System.Drawing.Size(37, 13)
        Me.lblDaySix.TabIndex = 137
        Me.lblDaySix.Text = "0: 000"
        '
        'pgbDaySix
        '
        Me.pgbDaySix.Location = New System.Drawing.Point(15, 245)
        Me.pgbDaySix.Name = "pgbDaySix"
        Me.pgbDaySix.Size = New System.Drawing.Size(372, 23)
        Me.pgbDaySix.TabIndex = 5
        '
        'lblDayFive
        '
        Me.lblDayFive.AutoSize = True
        Me.lblDayFive.Location = New System.Drawing.Point(12, 187)
        Me.lblDayFive.Name = "lblDayFive"
        Me.lblDayFive.Size = New System.Drawing.Size(37, 13)
        Me.lblDayFive.TabIndex = 136
        Me.lblDayFive.Text = "0: 000"
        '
        'pgbDaySeven
        '
        Me.pgbDaySeven.Location = New System.Drawing.Point(15, 289)
        Me.pgbDaySeven.Name = "pgbDaySeven"
        Me.pgbDaySeven.Size = New System.Drawing.Size(372, 23)
        Me.pgbDaySeven.TabIndex = 6
        '
        'lblDayFour
        '
        Me.lblDayFour.AutoSize = True
        Me.lblDayFour.Location = New System.Drawing.Point(12, 145)
        Me.lblDayFour.Name = "lblDayFour"
        Me.lblDayFour.Size = New System.Drawing.Size(37, 13)
        Me.lblDayFour.TabIndex = 135
        Me.lblDayFour.Text = "0: 000"
        '
        'lblDayOne
        '
        Me.lblDayOne.AutoSize = True
        Me.lblDayOne.Location = New System.Drawing.Point(12, 19)
        Me.lblDayOne.Name = "lblDayOne"
        Me.lblDayOne.Size = New System.Drawing.Size(37, 13)
        Me.lblDayOne.TabIndex = 132
        Me.lblDayOne.Text = "0: 000"
        '
        'lblDayThree
        '
        Me.lblDayThree.AutoSize = True
        Me.lblDayThree.Location = New System.Drawing.Point(12, 103)
        Me.lblDayThree.Name = "lblDayThree"
        Me.lblDayThree.Size = New System.Drawing.Size(37, 13)
        Me.lblDayThree.TabIndex = 134
        Me.lblDayThree.Text = "0: 000"
        '
        'lblDayTwo
        '
        Me.lblDayTwo.AutoSize = True
        Me.lblDayTwo.Location = New System.Drawing.Point(12, 61)
        Me.lblDayTwo.Name = "lblDayTwo"
        Me.lblDayTwo.Size = New System.Drawing.Size(37, 13)
        Me.lblDayTwo.TabIndex = 133
        Me.lblDayTwo.Text = "0: 000"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(218, 10)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(62, 13)
        Me.Label13.TabIndex = 141
        Me.Label13.Text = "Fecha Final"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 13)
        Me.Label12.TabIndex = 140
        Me.Label12.Text = "Fecha de Inicio"
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(221, 26)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(200, 20)
        Me.dtpTo.TabIndex = 139
        '
        'btnGetStats
        '
        Me.btnGetStats.Location = New System.Drawing.Point(221, 52)
        Me.btnGetStats.Name = "btnGetStats"
        Me.btnGetStats.Size = New System.Drawing.Size(200, 21)
        Me.btnGetStats.TabIndex = 131
        Me.btnGetStats.Text = "Get Stats"
        Me.btnGetStats.UseVisualStyleBackColor = True
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(15, 26)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(200, 20)
        Me.dtpFrom.TabIndex = 107
        '
        'cmbStatsType
        '
        Me.cmbStatsType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatsType.FormattingEnabled = True
        Me.cmbStatsType.Items.AddRange(New Object() {"Ninguno", "Jugadores del Día", "Experiencia Recolectada", "Tiempo Jugado", "Jugadores en Simultaneo", "Personajes del Día", "Misiones Completadas", "Calaveras Recolectadas"})
        Me.cmbStatsType.Location = New System.Drawing.Point(15, 52)
        Me.cmbStatsType.Name = "cmbStatsType"
        Me.cmbStatsType.Size = New System.Drawing.Size(200, 21)
        Me.cmbStatsType.TabIndex = 106
        '
        'frmEditor_Staff
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1066, 450)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmEditor_Staff"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.gpbTranslator.ResumeLayout(False)
        Me.gpbTranslator.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.gpbSound.ResumeLayout(False)
        Me.gpbSound.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.gpbArt.ResumeLayout(False)
        Me.gpbArt.PerformLayout()
        CType(Me.numArtSprite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.gpbWiki.ResumeLayout(False)
        Me.gpbWiki.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lstIndex As System.Windows.Forms.ListBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbSelDialog As System.Windows.Forms.ComboBox
    Friend WithEvents txtOriginalDialog As System.Windows.Forms.TextBox
    Friend WithEvents txtStartDialog As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtEndDialog As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreStartDialog As System.Windows.Forms.Button
    Friend WithEvents btnSaveDialog As System.Windows.Forms.Button
    Friend WithEvents btnClearDialog As System.Windows.Forms.Button
    Friend WithEvents txtOriginalEndDialog As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDialogType As System.Windows.Forms.Label
    Friend WithEvents lblDialogNpc As System.Windows.Forms.Label
    Friend WithEvents btnPreEndDialog As System.Windows.Forms.Button
    Friend WithEvents btnReloadDialog As System.Windows.Forms.Button
    Friend WithEvents gpbTranslator As System.Windows.Forms.GroupBox
    Friend WithEvents gpbSound As System.Windows.Forms.GroupBox
    Friend WithEvents btnSoundPlay As System.Windows.Forms.Button
    Friend WithEvents cmbSoundSel As System.Windows.Forms.ComboBox
    Friend WithEvents scrlSoundReload As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents gpbArt As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbArtType As System.Windows.Forms.ComboBox
    Friend WithEvents numArtSprite As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbSoundNpc As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents optSoundDie As System.Windows.Forms.RadioButton
    Friend WithEvents optSoundAttack As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents gpbWiki As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbWikiItem As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbWikiNpc As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbWikiRecipe As System.Windows.Forms.ComboBox
    Friend WithEvents btnArtTextures As System.Windows.Forms.Button
    Friend WithEvents btnOpenLanguageEditor As System.Windows.Forms.Button
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents btnExportEN As System.Windows.Forms.Button
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents cmbStatsType As System.Windows.Forms.ComboBox
    Friend WithEvents pgbDaySeven As System.Windows.Forms.ProgressBar
    Friend WithEvents pgbDaySix As System.Windows.Forms.ProgressBar
    Friend WithEvents pgbDayFive As System.Windows.Forms.ProgressBar
    Friend WithEvents pgbDayFour As System.Windows.Forms.ProgressBar
    Friend WithEvents pgbDayThree As System.Windows.Forms.ProgressBar
    Friend WithEvents pgbDayTwo As System.Windows.Forms.ProgressBar
    Friend WithEvents pgbDayOne As System.Windows.Forms.ProgressBar
    Friend WithEvents btnGetStats As System.Windows.Forms.Button
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDayOne As System.Windows.Forms.Label
    Friend WithEvents lblDaySeven As System.Windows.Forms.Label
    Friend WithEvents lblDaySix As System.Windows.Forms.Label
    Friend WithEvents lblDayFive As System.Windows.Forms.Label
    Friend WithEvents lblDayFour As System.Windows.Forms.Label
    Friend WithEvents lblDayThree As System.Windows.Forms.Label
    Friend WithEvents lblDayTwo As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblStatSeven As System.Windows.Forms.Label
    Friend WithEvents lblStatSix As System.Windows.Forms.Label
    Friend WithEvents lblStatFive As System.Windows.Forms.Label
    Friend WithEvents lblStatFour As System.Windows.Forms.Label
    Friend WithEvents lblStatThree As System.Windows.Forms.Label
    Friend WithEvents lblStatTwo As System.Windows.Forms.Label
    Friend WithEvents lblStatOne As System.Windows.Forms.Label
    Friend WithEvents optEspañol As System.Windows.Forms.RadioButton
    Friend WithEvents optIngles As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbArtPaperdoll As System.Windows.Forms.ComboBox
    Friend WithEvents btnArtApplyPaperdoll As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btnWikiNpcExport As System.Windows.Forms.Button
End Class

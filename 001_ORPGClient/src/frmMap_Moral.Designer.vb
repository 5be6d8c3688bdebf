<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMap_Moral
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
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lstIndex = New System.Windows.Forms.ListBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.chkCanCast = New System.Windows.Forms.CheckBox()
        Me.chkCanPK = New System.Windows.Forms.CheckBox()
        Me.chkCanPickupItem = New System.Windows.Forms.CheckBox()
        Me.chkCanDropItem = New System.Windows.Forms.CheckBox()
        Me.chkCanUseItem = New System.Windows.Forms.CheckBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.chkLoseExp = New System.Windows.Forms.CheckBox()
        Me.chkPartyQuest = New System.Windows.Forms.CheckBox()
        Me.chkCanRespawn = New System.Windows.Forms.CheckBox()
        Me.chkVitalRegen = New System.Windows.Forms.CheckBox()
        Me.chkisEvent = New System.Windows.Forms.CheckBox()
        Me.chkPlayerBlock = New System.Windows.Forms.CheckBox()
        Me.chkNoManaCost = New System.Windows.Forms.CheckBox()
        Me.chkCanDrill = New System.Windows.Forms.CheckBox()
        Me.chkIsFestival = New System.Windows.Forms.CheckBox()
        Me.chkLeaveIfLogOut = New System.Windows.Forms.CheckBox()
        Me.chkCanSummon = New System.Windows.Forms.CheckBox()
        Me.chkIsOXZone = New System.Windows.Forms.CheckBox()
        Me.chkJail = New System.Windows.Forms.CheckBox()
        Me.chkIsBossArena = New System.Windows.Forms.CheckBox()
        Me.chkRespawnMap = New System.Windows.Forms.CheckBox()
        Me.chkCity = New System.Windows.Forms.CheckBox()
        Me.chkParty = New System.Windows.Forms.CheckBox()
        Me.chkNoProjectileCost = New System.Windows.Forms.CheckBox()
        Me.cmbRanking = New System.Windows.Forms.ComboBox()
        Me.chkTrade = New System.Windows.Forms.CheckBox()
        Me.chkDungeon = New System.Windows.Forms.CheckBox()
        Me.chkCanWarp = New System.Windows.Forms.CheckBox()
        Me.chkCanCastBuff = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(225, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(187, 20)
        Me.txtName.TabIndex = 17
        '
        'lstIndex
        '
        Me.lstIndex.FormattingEnabled = True
        Me.lstIndex.Location = New System.Drawing.Point(12, 12)
        Me.lstIndex.Name = "lstIndex"
        Me.lstIndex.Size = New System.Drawing.Size(196, 381)
        Me.lstIndex.TabIndex = 16
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(259, 411)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(120, 28)
        Me.cmdClose.TabIndex = 19
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(12, 411)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(120, 28)
        Me.cmdSave.TabIndex = 18
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'chkCanCast
        '
        Me.chkCanCast.AutoSize = True
        Me.chkCanCast.Location = New System.Drawing.Point(224, 112)
        Me.chkCanCast.Name = "chkCanCast"
        Me.chkCanCast.Size = New System.Drawing.Size(103, 17)
        Me.chkCanCast.TabIndex = 59
        Me.chkCanCast.Text = "Can cast spells?"
        Me.chkCanCast.UseVisualStyleBackColor = True
        '
        'chkCanPK
        '
        Me.chkCanPK.AutoSize = True
        Me.chkCanPK.Location = New System.Drawing.Point(224, 89)
        Me.chkCanPK.Name = "chkCanPK"
        Me.chkCanPK.Size = New System.Drawing.Size(46, 17)
        Me.chkCanPK.TabIndex = 59
        Me.chkCanPK.Text = "PvP"
        Me.chkCanPK.UseVisualStyleBackColor = True
        '
        'chkCanPickupItem
        '
        Me.chkCanPickupItem.AutoSize = True
        Me.chkCanPickupItem.Location = New System.Drawing.Point(348, 89)
        Me.chkCanPickupItem.Name = "chkCanPickupItem"
        Me.chkCanPickupItem.Size = New System.Drawing.Size(64, 17)
        Me.chkCanPickupItem.TabIndex = 60
        Me.chkCanPickupItem.Text = "Pick Up"
        Me.chkCanPickupItem.UseVisualStyleBackColor = True
        '
        'chkCanDropItem
        '
        Me.chkCanDropItem.AutoSize = True
        Me.chkCanDropItem.Location = New System.Drawing.Point(348, 66)
        Me.chkCanDropItem.Name = "chkCanDropItem"
        Me.chkCanDropItem.Size = New System.Drawing.Size(49, 17)
        Me.chkCanDropItem.TabIndex = 61
        Me.chkCanDropItem.Text = "Drop"
        Me.chkCanDropItem.UseVisualStyleBackColor = True
        '
        'chkCanUseItem
        '
        Me.chkCanUseItem.AutoSize = True
        Me.chkCanUseItem.Location = New System.Drawing.Point(224, 135)
        Me.chkCanUseItem.Name = "chkCanUseItem"
        Me.chkCanUseItem.Size = New System.Drawing.Size(98, 17)
        Me.chkCanUseItem.TabIndex = 62
        Me.chkCanUseItem.Text = "Can use items?"
        Me.chkCanUseItem.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(138, 411)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(120, 28)
        Me.btnDelete.TabIndex = 63
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'chkLoseExp
        '
        Me.chkLoseExp.AutoSize = True
        Me.chkLoseExp.Location = New System.Drawing.Point(224, 158)
        Me.chkLoseExp.Name = "chkLoseExp"
        Me.chkLoseExp.Size = New System.Drawing.Size(97, 17)
        Me.chkLoseExp.TabIndex = 61
        Me.chkLoseExp.Text = "Can lose EXP?"
        Me.chkLoseExp.UseVisualStyleBackColor = True
        '
        'chkPartyQuest
        '
        Me.chkPartyQuest.AutoSize = True
        Me.chkPartyQuest.Location = New System.Drawing.Point(224, 181)
        Me.chkPartyQuest.Name = "chkPartyQuest"
        Me.chkPartyQuest.Size = New System.Drawing.Size(101, 17)
        Me.chkPartyQuest.TabIndex = 64
        Me.chkPartyQuest.Text = "PartyQuest map"
        Me.chkPartyQuest.UseVisualStyleBackColor = True
        '
        'chkCanRespawn
        '
        Me.chkCanRespawn.AutoSize = True
        Me.chkCanRespawn.Location = New System.Drawing.Point(224, 204)
        Me.chkCanRespawn.Name = "chkCanRespawn"
        Me.chkCanRespawn.Size = New System.Drawing.Size(125, 17)
        Me.chkCanRespawn.TabIndex = 65
        Me.chkCanRespawn.Text = "Can player respawn?"
        Me.chkCanRespawn.UseVisualStyleBackColor = True
        '
        'chkVitalRegen
        '
        Me.chkVitalRegen.AutoSize = True
        Me.chkVitalRegen.Location = New System.Drawing.Point(224, 227)
        Me.chkVitalRegen.Name = "chkVitalRegen"
        Me.chkVitalRegen.Size = New System.Drawing.Size(124, 17)
        Me.chkVitalRegen.TabIndex = 66
        Me.chkVitalRegen.Text = "Vitals Regeneration?"
        Me.chkVitalRegen.UseVisualStyleBackColor = True
        '
        'chkisEvent
        '
        Me.chkisEvent.AutoSize = True
        Me.chkisEvent.Location = New System.Drawing.Point(225, 250)
        Me.chkisEvent.Name = "chkisEvent"
        Me.chkisEvent.Size = New System.Drawing.Size(77, 17)
        Me.chkisEvent.TabIndex = 67
        Me.chkisEvent.Text = "Event map"
        Me.chkisEvent.UseVisualStyleBackColor = True
        '
        'chkPlayerBlock
        '
        Me.chkPlayerBlock.AutoSize = True
        Me.chkPlayerBlock.Location = New System.Drawing.Point(224, 273)
        Me.chkPlayerBlock.Name = "chkPlayerBlock"
        Me.chkPlayerBlock.Size = New System.Drawing.Size(91, 17)
        Me.chkPlayerBlock.TabIndex = 68
        Me.chkPlayerBlock.Text = "Player Block?"
        Me.chkPlayerBlock.UseVisualStyleBackColor = True
        '
        'chkNoManaCost
        '
        Me.chkNoManaCost.AutoSize = True
        Me.chkNoManaCost.Location = New System.Drawing.Point(348, 135)
        Me.chkNoManaCost.Name = "chkNoManaCost"
        Me.chkNoManaCost.Size = New System.Drawing.Size(100, 17)
        Me.chkNoManaCost.TabIndex = 69
        Me.chkNoManaCost.Text = "No Mana Cost?"
        Me.chkNoManaCost.UseVisualStyleBackColor = True
        '
        'chkCanDrill
        '
        Me.chkCanDrill.AutoSize = True
        Me.chkCanDrill.Location = New System.Drawing.Point(348, 158)
        Me.chkCanDrill.Name = "chkCanDrill"
        Me.chkCanDrill.Size = New System.Drawing.Size(71, 17)
        Me.chkCanDrill.TabIndex = 70
        Me.chkCanDrill.Text = "Can Drill?"
        Me.chkCanDrill.UseVisualStyleBackColor = True
        '
        'chkIsFestival
        '
        Me.chkIsFestival.AutoSize = True
        Me.chkIsFestival.Location = New System.Drawing.Point(348, 181)
        Me.chkIsFestival.Name = "chkIsFestival"
        Me.chkIsFestival.Size = New System.Drawing.Size(62, 17)
        Me.chkIsFestival.TabIndex = 71
        Me.chkIsFestival.Text = "Festival"
        Me.chkIsFestival.UseVisualStyleBackColor = True
        '
        'chkLeaveIfLogOut
        '
        Me.chkLeaveIfLogOut.AutoSize = True
        Me.chkLeaveIfLogOut.Location = New System.Drawing.Point(348, 204)
        Me.chkLeaveIfLogOut.Name = "chkLeaveIfLogOut"
        Me.chkLeaveIfLogOut.Size = New System.Drawing.Size(111, 17)
        Me.chkLeaveIfLogOut.TabIndex = 72
        Me.chkLeaveIfLogOut.Text = "Leave if Log Out?"
        Me.chkLeaveIfLogOut.UseVisualStyleBackColor = True
        '
        'chkCanSummon
        '
        Me.chkCanSummon.AutoSize = True
        Me.chkCanSummon.Location = New System.Drawing.Point(348, 227)
        Me.chkCanSummon.Name = "chkCanSummon"
        Me.chkCanSummon.Size = New System.Drawing.Size(93, 17)
        Me.chkCanSummon.TabIndex = 73
        Me.chkCanSummon.Text = "Can summon?"
        Me.chkCanSummon.UseVisualStyleBackColor = True
        '
        'chkIsOXZone
        '
        Me.chkIsOXZone.AutoSize = True
        Me.chkIsOXZone.Location = New System.Drawing.Point(348, 250)
        Me.chkIsOXZone.Name = "chkIsOXZone"
        Me.chkIsOXZone.Size = New System.Drawing.Size(69, 17)
        Me.chkIsOXZone.TabIndex = 74
        Me.chkIsOXZone.Text = "OX Zone"
        Me.chkIsOXZone.UseVisualStyleBackColor = True
        '
        'chkJail
        '
        Me.chkJail.AutoSize = True
        Me.chkJail.Location = New System.Drawing.Point(348, 273)
        Me.chkJail.Name = "chkJail"
        Me.chkJail.Size = New System.Drawing.Size(41, 17)
        Me.chkJail.TabIndex = 75
        Me.chkJail.Text = "Jail"
        Me.chkJail.UseVisualStyleBackColor = True
        '
        'chkIsBossArena
        '
        Me.chkIsBossArena.AutoSize = True
        Me.chkIsBossArena.Location = New System.Drawing.Point(224, 296)
        Me.chkIsBossArena.Name = "chkIsBossArena"
        Me.chkIsBossArena.Size = New System.Drawing.Size(80, 17)
        Me.chkIsBossArena.TabIndex = 76
        Me.chkIsBossArena.Text = "Boss Arena"
        Me.chkIsBossArena.UseVisualStyleBackColor = True
        '
        'chkRespawnMap
        '
        Me.chkRespawnMap.AutoSize = True
        Me.chkRespawnMap.Location = New System.Drawing.Point(348, 296)
        Me.chkRespawnMap.Name = "chkRespawnMap"
        Me.chkRespawnMap.Size = New System.Drawing.Size(143, 17)
        Me.chkRespawnMap.TabIndex = 77
        Me.chkRespawnMap.Text = "Respawn Map when join"
        Me.chkRespawnMap.UseVisualStyleBackColor = True
        '
        'chkCity
        '
        Me.chkCity.AutoSize = True
        Me.chkCity.Location = New System.Drawing.Point(224, 319)
        Me.chkCity.Name = "chkCity"
        Me.chkCity.Size = New System.Drawing.Size(43, 17)
        Me.chkCity.TabIndex = 78
        Me.chkCity.Text = "City"
        Me.chkCity.UseVisualStyleBackColor = True
        '
        'chkParty
        '
        Me.chkParty.AutoSize = True
        Me.chkParty.Location = New System.Drawing.Point(348, 319)
        Me.chkParty.Name = "chkParty"
        Me.chkParty.Size = New System.Drawing.Size(50, 17)
        Me.chkParty.TabIndex = 79
        Me.chkParty.Text = "Party"
        Me.chkParty.UseVisualStyleBackColor = True
        '
        'chkNoProjectileCost
        '
        Me.chkNoProjectileCost.AutoSize = True
        Me.chkNoProjectileCost.Location = New System.Drawing.Point(224, 342)
        Me.chkNoProjectileCost.Name = "chkNoProjectileCost"
        Me.chkNoProjectileCost.Size = New System.Drawing.Size(110, 17)
        Me.chkNoProjectileCost.TabIndex = 80
        Me.chkNoProjectileCost.Text = "No Projectile Cost"
        Me.chkNoProjectileCost.UseVisualStyleBackColor = True
        '
        'cmbRanking
        '
        Me.cmbRanking.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRanking.FormattingEnabled = True
        Me.cmbRanking.Items.AddRange(New Object() {"Single", "Double-X", "Double-Y", "Cross"})
        Me.cmbRanking.Location = New System.Drawing.Point(224, 365)
        Me.cmbRanking.Name = "cmbRanking"
        Me.cmbRanking.Size = New System.Drawing.Size(103, 21)
        Me.cmbRanking.TabIndex = 95
        '
        'chkTrade
        '
        Me.chkTrade.AutoSize = True
        Me.chkTrade.Location = New System.Drawing.Point(348, 342)
        Me.chkTrade.Name = "chkTrade"
        Me.chkTrade.Size = New System.Drawing.Size(54, 17)
        Me.chkTrade.TabIndex = 96
        Me.chkTrade.Text = "Trade"
        Me.chkTrade.UseVisualStyleBackColor = True
        '
        'chkDungeon
        '
        Me.chkDungeon.AutoSize = True
        Me.chkDungeon.Location = New System.Drawing.Point(348, 365)
        Me.chkDungeon.Name = "chkDungeon"
        Me.chkDungeon.Size = New System.Drawing.Size(70, 17)
        Me.chkDungeon.TabIndex = 97
        Me.chkDungeon.Text = "Dungeon"
        Me.chkDungeon.UseVisualStyleBackColor = True
        '
        'chkCanWarp
        '
        Me.chkCanWarp.AutoSize = True
        Me.chkCanWarp.Location = New System.Drawing.Point(224, 66)
        Me.chkCanWarp.Name = "chkCanWarp"
        Me.chkCanWarp.Size = New System.Drawing.Size(80, 17)
        Me.chkCanWarp.TabIndex = 98
        Me.chkCanWarp.Text = "Can Warp?"
        Me.chkCanWarp.UseVisualStyleBackColor = True
        '
        'chkCanCastBuff
        '
        Me.chkCanCastBuff.AutoSize = True
        Me.chkCanCastBuff.Location = New System.Drawing.Point(348, 112)
        Me.chkCanCastBuff.Name = "chkCanCastBuff"
        Me.chkCanCastBuff.Size = New System.Drawing.Size(100, 17)
        Me.chkCanCastBuff.TabIndex = 99
        Me.chkCanCastBuff.Text = "Can cast buffs?"
        Me.chkCanCastBuff.UseVisualStyleBackColor = True
        '
        'frmMap_Moral
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 451)
        Me.Controls.Add(Me.chkCanCastBuff)
        Me.Controls.Add(Me.chkCanWarp)
        Me.Controls.Add(Me.chkDungeon)
        Me.Controls.Add(Me.chkTrade)
        Me.Controls.Add(Me.cmbRanking)
        Me.Controls.Add(Me.chkNoProjectileCost)
        Me.Controls.Add(Me.chkParty)
        Me.Controls.Add(Me.chkCity)
        Me.Controls.Add(Me.chkRespawnMap)
        Me.Controls.Add(Me.chkIsBossArena)
        Me.Controls.Add(Me.chkJail)
        Me.Controls.Add(Me.chkIsOXZone)
        Me.Controls.Add(Me.chkCanSummon)
        Me.Controls.Add(Me.chkLeaveIfLogOut)
        Me.Controls.Add(Me.chkIsFestival)
        Me.Controls.Add(Me.chkCanDrill)
        Me.Controls.Add(Me.chkNoManaCost)
        Me.Controls.Add(Me.chkPlayerBlock)
        Me.Controls.Add(Me.chkisEvent)
        Me.Controls.Add(Me.chkVitalRegen)
        Me.Controls.Add(Me.chkCanRespawn)
        Me.Controls.Add(Me.chkPartyQuest)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.chkCanUseItem)
        Me.Controls.Add(Me.chkCanDropItem)
        Me.Controls.Add(Me.chkLoseExp)
        Me.Controls.Add(Me.chkCanPickupItem)
        Me.Controls.Add(Me.chkCanPK)
        Me.Controls.Add(Me.chkCanCast)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lstIndex)
        Me.Name = "frmMap_Moral"
        Me.Text = "frmEditor_Moral"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtName As TextBox
    Friend WithEvents lstIndex As ListBox
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdSave As Button
    Friend WithEvents chkCanCast As CheckBox
    Friend WithEvents chkCanPK As CheckBox
    Friend WithEvents chkCanPickupItem As CheckBox
    Friend WithEvents chkCanDropItem As CheckBox
    Friend WithEvents chkCanUseItem As CheckBox
    Friend WithEvents btnDelete As Button
    Friend WithEvents chkLoseExp As CheckBox
    Friend WithEvents chkPartyQuest As CheckBox
    Friend WithEvents chkCanRespawn As CheckBox
    Friend WithEvents chkVitalRegen As CheckBox
    Friend WithEvents chkisEvent As CheckBox
    Friend WithEvents chkPlayerBlock As CheckBox
    Friend WithEvents chkNoManaCost As CheckBox
    Friend WithEvents chkCanDrill As CheckBox
    Friend WithEvents chkIsFestival As CheckBox
    Friend WithEvents chkLeaveIfLogOut As CheckBox
    Friend WithEvents chkCanSummon As CheckBox
    Friend WithEvents chkIsOXZone As CheckBox
    Friend WithEvents chkJail As CheckBox
    Friend WithEvents chkIsBossArena As CheckBox
    Friend WithEvents chkRespawnMap As CheckBox
    Friend WithEvents chkCity As CheckBox
    Friend WithEvents chkParty As CheckBox
    Friend WithEvents chkNoProjectileCost As CheckBox
    Friend WithEvents cmbRanking As ComboBox
    Friend WithEvents chkTrade As CheckBox
    Friend WithEvents chkDungeon As CheckBox
    Friend WithEvents chkCanWarp As CheckBox
    Friend WithEvents chkCanCastBuff As CheckBox
End Class

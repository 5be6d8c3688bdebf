' Declares the designer-generated controls of a partial Windows Forms form class: numeric
' spinners, a script combo box, a vital-percentage checkbox and their labels, plus a private SFML
' integer vector.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmItem
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in this class handle these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents numBronzeSkull As NumericUpDown
    Friend WithEvents Label47 As Label
    Friend WithEvents numSkull As NumericUpDown
    Friend WithEvents Label46 As Label
    Friend WithEvents numDodge As NumericUpDown
    Friend WithEvents Label49 As Label
    Friend WithEvents numExpPenalty As NumericUpDown
    Friend WithEvents cmbScript As ComboBox
    Friend WithEvents Label50 As Label
    Friend WithEvents chkVitalPercentage As CheckBox
    Friend WithEvents numSpecialSalePrice As NumericUpDown
    Friend WithEvents Label51 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents numBleedingDamage As NumericUpDown

    Private nVect As SFML.System.Vector2i

End Class

Partial Module modConstants

    ' Tex_Bars(1) is the vital bar sheet of four rows: HP fill, HP background, MP fill, MP
    ' background. BarHP is both that sheet's number and the HP background row; BarSP is the MP
    ' background row.
    Public Const BarHP As Byte = 1
    Public Const BarSP As Byte = 3

    ' Menu windows of the login, user-name and character creation screens (clsMenuUI numbers).
    Public Const GUIWINDOW_LOGIN As Byte = UIEnum.UI_MENU_LOGIN
    Public Const GUIWINDOW_GETNAME As Byte = UIEnum.GETUSERNAME
    Public Const GUIWINDOW_NEWCHAR As Byte = UIEnum.UI_MENU_NEWCHAR
    Public Const GUIWINDOW_NEWCHARBG As Byte = UIEnum.SELECTCLASS
    ' Tex_UI number of the save-username check mark.
    Public Const GUIWINDOW_ZOOM_CHECKED As Integer = UITexture.ZoomChecked

    ' Character creation buttons (button.cfg ids). The six class buttons are 17 to 22 and the ten
    ' hair tints start at 23, as DrawButtonByWindow and the class keys read them; 33 and 34 are the
    ' sex pair ResetData presses and clears. 36 is a dialogue answer, so the rest start at 35 and
    ' skip it.
    Public Const BUTTON_NEWCHARCLASSSELECT As Integer = 17
    Public Const BUTTON_NEWCHARHAIRTINT As Integer = 23
    Public Const BUTTON_NEWCHARSEXMALE As Integer = 33
    Public Const BUTTON_NEWCHARSEXFEMALE As Integer = 34
    Public Const BUTTON_NEWCHARPIC As Integer = 35
    Public Const BUTTON_NEWCHARHAIR As Integer = 37
    Public Const BUTTON_NEWCHARCONFIRM As Integer = 38
    Public Const BUTTON_NEWCHARBACK As Integer = 39

    ' The four classes character creation accepts (PlayerClass values, see ClassType).
    Public Const CLASS_JORNEY As Byte = PlayerClass.Knight
    Public Const CLASS_WARRIOR As Byte = PlayerClass.Stalker
    Public Const CLASS_MAGE As Byte = PlayerClass.Mage
    Public Const CLASS_PIRATE As Byte = PlayerClass.Hunter
    ' Tex_Misc number before the class icons: class n draws Tex_Misc(CLASS_ICON_POSITION + n),
    ' after the sheets other code uses by number.
    Public Const CLASS_ICON_POSITION As Byte = 53

    ' Login and user-name screen buttons (button.cfg ids). Nothing fixes them; they are numbered
    ' in a block no other screen uses.
    Public Const BUTTON_LOGIN_LOGIN As Integer = 383
    Public Const BUTTON_LOGIN_REGISTER As Integer = 384
    Public Const BUTTON_LOGIN_FORGOT As Integer = 385
    Public Const BUTTON_LOGIN_ACCCONFIG As Integer = 386
    Public Const BUTTON_LOGIN_OPTIONS As Integer = 387
    Public Const BUTTON_LOGIN_WRITING1 As Integer = 388
    Public Const BUTTON_LOGIN_WRITING2 As Integer = 389
    Public Const BUTTON_LOGIN_SAVEUSER As Integer = 390
    Public Const BUTTON_LOGIN_EXIT As Integer = 391
    Public Const BUTTON_GETUSERVOLTAR As Integer = 419
    Public Const BUTTON_GETUSERWRITING1 As Integer = 420
    Public Const BUTTON_GETUSERWRITING2 As Integer = 421
    Public Const BUTTON_GETUSERPLAY As Integer = 422

End Module

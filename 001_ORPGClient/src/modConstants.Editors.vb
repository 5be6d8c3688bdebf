Partial Module modConstants

    ' Graphics folder under the application path, as CheckGraphicFiles counts it.
    Public Const GraphicsDir As String = "\data files\graphics\"

    ' Moral slots 0 to MAX_MAPMORAL, as ModTypes declares Moral(40).
    Public Const MAX_MORAL As Byte = MAX_MAPMORAL + 1

    ' EditorEnum.minigame; frmEditor_Minigame saves with 44.
    Public Const EDITOR_MINIGAME As Byte = 44
    ' No editor has this number (EditorEnum.count), so showEditor only runs its access check.
    Public Const EDITOR_ACCOUNT As Byte = 46

End Module

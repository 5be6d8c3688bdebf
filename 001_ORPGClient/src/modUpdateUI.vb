''' <summary>
''' Holds loading and window flags, editor initialisation flags and the table of supported screen
''' resolutions. Load_Resolution fills Resolution with nine width-by-height pairs, indices 0 to
''' MAX_RESOLUTIONS, ordered from widest to narrowest. It has to run before any code indexes
''' Resolution by an option value such as Options.Resolution.
''' </summary>
Module modUpdateUI

    Public Const MAX_ZOOMRESOLUTION As Byte = 7
    ''' <summary>
    ''' MAX_RESOLUTIONS is the highest index, not the count, so the table holds nine entries.
    ''' SaveTempOptions rejects any index above it.
    ''' </summary>
    Public Const MAX_RESOLUTIONS As Byte = 8
    Public Resolution() As Vector2

    Public StopClientLoad As Boolean
    Public GameDestroyed As Boolean
    Public ReloadFrmMain As Boolean
    Public frmloadvisible As Boolean
    Public frmmaingamevisible As Boolean

    'Editor
    Public txtChatAdd As String
    Public VbKeyShift As Boolean ' SHIFT
    Public VbKeyControl As Boolean ' ctrl
    Public InitMapEditor As Boolean
    Public InitItemEditor As Boolean
    Public InitResourceEditor As Boolean
    Public InitPuzzleEditor As Boolean
    Public InitNPCEditor As Boolean
    Public InitSpellEditor As Boolean
    Public InitShopEditor As Boolean
    Public InitAnimationEditor As Boolean
    Public InitQUESTEditor As Boolean
    Public initQuestTalkEditor As Boolean
    Public initMapAnimationEditor As Boolean
    Public initLanguageEditor As Boolean
    Public InitFontEditor As Boolean
    Public initWorldEditor As Boolean
    Public InitProjectilEditor As Boolean
    Public InitMoralEditor As Boolean
    Public InitFramesEditor As Boolean
    Public InitGUIEditor As Boolean
    Public InitCardEditor As Boolean
    Public InitCraftingEditor As Boolean
    Public InitMapTopoEditor As Boolean
    Public InitConditionEditor As Boolean

    'Trade
    Public Tradername As String

    ''' <summary>
    ''' ReDim discards any earlier contents, and each index then gets a fixed pair. For example,
    ''' index 1 gives 1920 by 1080 and index 8 gives 960 by 640, while indices 4 and 5 differ only
    ''' in width (1366 and 1360).
    ''' </summary>
    Public Sub Load_Resolution()
        ReDim Resolution(MAX_RESOLUTIONS)
        For i As Integer = 0 To MAX_RESOLUTIONS
            Select Case i
                Case 0
                    Resolution(i) = New Vector2(2560, 1440)
                Case 1
                    Resolution(i) = New Vector2(1920, 1080)
                Case 2
                    Resolution(i) = New Vector2(1600, 900)
                Case 3
                    Resolution(i) = New Vector2(1440, 900)
                Case 4
                    Resolution(i) = New Vector2(1366, 768)
                Case 5
                    Resolution(i) = New Vector2(1360, 768)
                Case 6
                    Resolution(i) = New Vector2(1280, 720)
                Case 7
                    Resolution(i) = New Vector2(1024, 768)
                Case 8
                    Resolution(i) = New Vector2(960, 640)
            End Select
        Next i
    End Sub

End Module

' Holds client-wide mutable state read and written from many screens: sound and chat signal flags,
' selection indices, editor and view toggles, right-side notification records, combo and
' animated-text caches, and a pending copy of the options screen. ResetTempOptions copies the live
' Options into TempOptions, the options UI edits TempOptions, and SaveTempOptions writes the
' values back and applies them. A maintainer should keep that pairing: call Reset before editing
' and Save to commit.
Option Explicit On
Option Strict On
Module modTemp

    Public LoadStatus As String
    Public GameVersion As UShort
    Public Const GameRevision As Byte = 0

    Public Const clientSettingVersion As Byte = 2

    'Sounds
    Public signalSkill As Boolean
    Public signalParty As Boolean
    Public signalCraft As Boolean
    Public signalCard As Boolean
    Public signalMaster As Boolean
    Public signalAchievement As Boolean

    'Chat
    Public signalChatWhisper As Boolean
    Public signalChatTrade As Boolean
    Public signalChatParty As Boolean
    Public signalChatCombat As Boolean

    Public emoticonAnim As Byte
    Public TreeDir As Byte
    Public TreeFall As Double
    Public GameLastPacket As ServerPackets

    Public ChoiceKeySelect As Byte
    Public ChoiceSelected As Boolean
    Public WaitChar As Boolean
    Public RepeatSong As Boolean
    Public MinimizeQuestLog As Boolean

    Public GameTime As Integer
    Public PlayerWalkDelay As Integer

    'Inventory
    Public SelectedShopSlot As Byte
    Public SelectedInvSlot As UShort
    Public SelectedInvType As Boolean

    'Items
    Public PlayerWear() As Integer 'Control of Skins


    'Editor
    Public TravelActive As Boolean
    Public showAdminWorldMap As Boolean
    Public showGameStats As Boolean

    'Game Designs
    Public PuzzleIndex As Integer

    Public myDesktopSize As Size
    Public myDesktopZoomSize As Size

    Public MAX_LEVELS As UShort

    'Custom Interface
    Public GUIIndex As Long
    Public ButtonRGBIndex As Long
    Public LabelIndex As Long
    Public ClickOnGUI As Integer

    'Player Task Interfaces
    Public TimeToRespawn As Byte
    Public TimeToRespawn2 As Byte
    Public StartUpper As Boolean
    Public ShowQuestDialog As Boolean
    Public playerQuestLogTemp As Byte

    Public NewCharacterTimer As Integer
    Public NewCharacterClass As Integer
    Public NewCharacterSpell As Boolean

    'New System Management
    Public UpdateScreen As Boolean

    'Right Menu Notifications 'Autoexpiration/Anim
    Public RightLog(MaxQuestLog - 1) As RightLogRec

    ''' <summary>
    ''' RightLog is sized MaxQuestLog - 1, which gives indices 0 to 5, that is, six notification
    ''' entries.
    ''' </summary>
    Public Structure RightLogRec
        Dim Title As String
        Dim Msg As String
        Dim Type As Byte
        Dim Icon As Integer
        Dim Alpha As Integer
        Dim dY As Integer
        Dim Timer As Long
    End Structure

    'Combo System Information
    Public ComboCache() As ComboCacheDataRec
    Public Structure ComboCacheDataRec
        Dim Num As Integer
        Dim Anim As Integer
        Dim Require As Integer
    End Structure

    ''' <summary>
    ''' AnimatedText and ComboCache start unallocated and must be sized before use.
    ''' </summary>
    Public AnimatedText() As AnimatedTextRec
    Public Structure AnimatedTextRec
        Dim InUse As Boolean 'Pos, Time to show, Speed Used
        Dim LeftText As String
        Dim GetPos As Vector2
        Dim GoLeft As Boolean
        Dim Text As String
        Dim TextCopy As String
        Dim CacheText As String
        Dim Timer As Integer
        Dim Speed As Integer
    End Structure

    Public DoTheResChange As Boolean
    Public TrySaveInterface As Boolean


    Public TempOptions As TempOptionsRec
    Public Structure TempOptionsRec
        Dim Fullscreen As Boolean
        Dim WindowsCursor As Boolean
        Dim Resolution As Byte
        Dim Language As String
        Dim CaptureQuality As String
    End Structure

    ''' <summary>
    ''' Copies each live option field into TempOptions, so edits made in the options screen can be
    ''' discarded by not saving.
    ''' </summary>
    Public Sub ResetTempOptions()
        With TempOptions
            .Fullscreen = Options.FullScreen
            .Language = Options.Lang
            .Resolution = Options.Resolution
            .WindowsCursor = Options.WindowsCursor
            .CaptureQuality = Options.ScreenShotFormat
        End With
    End Sub

    ''' <summary>
    ''' When WindowsCursor is off, the cursor is built from blank.ico under the application path.
    ''' Loading a Cursor from a file throws if that file is missing or unreadable.
    ''' </summary>
    Public Sub SaveTempOptions()
        Dim filePath As String = String.Format("{0}\data files\graphics\blank.ico", GetAppPath)

        With Options
            .Lang = TempOptions.Language
            .ScreenShotFormat = TempOptions.CaptureQuality
            .WindowsCursor = TempOptions.WindowsCursor

            If .WindowsCursor = True Then
                LoadGameCursor(Windows.Forms.Cursors.Default)
            Else
                LoadGameCursor(New Windows.Forms.Cursor(filePath))
            End If

            ' A resolution index above MAX_RESOLUTIONS (8), such as 9, is ignored and
            ' SetScreenZoom is skipped. Language, capture format, cursor and fullscreen are still
            ' applied.
            If Not TempOptions.Resolution > MAX_RESOLUTIONS Then
                .Resolution = TempOptions.Resolution
                SetScreenZoom(.Zoom, False)
            End If
            .FullScreen = TempOptions.Fullscreen
            ' Both branches set UpdateScreen and give the Fullscreen and Windowed buttons opposite
            ' states, 0 and 2, so exactly one of the two reflects the chosen mode.
            If .FullScreen = True Then
                FullScreen = True
                UpdateScreen = True
                Buttons(ButtonType.Fullscreen).state = 0
                Buttons(ButtonType.Windowed).state = 2
            Else
                FullScreen = False
                UpdateScreen = True
                Buttons(ButtonType.Fullscreen).state = 2
                Buttons(ButtonType.Windowed).state = 0
            End If
        End With
    End Sub

    Public QuestTabSelected As Byte = 1
    Public tutorialIndex As Integer = -1

    Public mapTopoIconRotation As Byte = 1
    Public maxTopoIconRotation As Byte = 1

End Module

''' <summary>
''' Holds the launcher's shared state as module fields: window images and slider entries, client
''' version counters, status flags, and the Launcher record that Load_Data fills from data.bin and
''' Save_Data writes back field by field in one fixed order.
''' </summary>
Module modGlobals
    Public LauncherInit As Boolean

    'batton sprite positions
    Public Const BarWidth As Integer = 494
    Public backgroundImg, barImg, sliderLeftImg, sliderRightImg As Image
    Public sliderMaintenance As Image
    Public sliderError As Image
    ''' <summary>
    ''' startImg and repairImg each hold three images, indexes 0 to 2.
    ''' </summary>
    Public startImg(2), repairImg(2) As Image
    ''' <summary>
    ''' Four entries, indexes 0 to 3.
    ''' </summary>
    Public Slider(3) As SliderRec
    Public sliderIndex As Byte

    'internal
    Public Const MaxProcesses As Byte = 255
    Public Const STEAM_ID As String = "steam://rungameid/1020780"

    'client
    Public ClientVersion As Integer
    ''' <summary>
    ''' Save_Version lowers ClientVersion to this value before writing, so the saved version never
    ''' exceeds it.
    ''' </summary>
    Public LastVer As Integer
    ''' <summary>
    ''' Set to ClientVersion only after Save_Version has written the file.
    ''' </summary>
    Public LastSave As Integer
    Public LastDownload As Integer
    Public IsUpdated As Boolean
    Public WhileExtract As Boolean
    Public progressFTP As String
    Public Maintenance As Boolean
    Public Fail As Boolean

    Public Launcher As LauncherRec

    ''' <summary>
    ''' The file layout follows the read and write order in Load_Data and Save_Data, not this field
    ''' order; Path and Language are never stored.
    ''' </summary>
    Structure LauncherRec
        Dim Game As GameRec
        Dim FTP As FTPRec
        Dim Path As String
        Dim ConfigDir As String
        Dim Language As String
        ''' <summary>
        ''' Load_Data resizes this to 256 slots and reads indexes 0 through MaxProcesses (255), so
        ''' every slot is filled.
        ''' </summary>
        Dim ProcessList() As String
        Dim VersionDir As String
        Dim VersionFormat As String
        Dim ResourcesDir As String
        Dim ErrorDir As String
        ''' <summary>
        ''' Three strings, indexes 0 to 2, read and written in order.
        ''' </summary>
        Dim DownloadLabelColor() As String
        Dim News As NewsRec
    End Structure

    Structure GameRec
        Dim Name As String
        Dim Website As String
        Dim Executable As String
    End Structure

    Structure FTPRec
        Dim ZipDir As String
    End Structure

    Structure NewsRec
        Dim Active As Boolean
        Dim DefaultText As String
        ''' <summary>
        ''' Three bytes, indexes 0 to 2, resized in Load_Data before reading.
        ''' </summary>
        Dim LabelColor() As Byte
    End Structure

    Structure SliderRec
        Dim Texture As Image
        Dim Url As String
        Dim Title As String
    End Structure

End Module

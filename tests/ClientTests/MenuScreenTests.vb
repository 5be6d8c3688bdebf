Imports System.IO
Imports Xunit
Imports ORPGClient

''' <summary>
''' The client reads and writes its data files under its start-up folder, which under the test host
''' is the host's own folder. The shipped data set (with the language files the client build makes)
''' is copied there, and the folder is removed again if it was made here. The client keeps its state
''' in modules, so these tests run on their own.
''' </summary>
<CollectionDefinition("Menu screens", DisableParallelization:=True)>
Public Class MenuScreensCollection
    Implements ICollectionFixture(Of MenuScreenFolders)
End Class

Public Class MenuScreenFolders
    Implements IDisposable

    Private ReadOnly made As String

    Public Sub New()
        Dim shipped As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files")
        Dim target As String = Path.Combine(GetAppPath(), "data files")
        If Not Directory.Exists(target) Then made = target
        For Each shippedFile In Directory.GetFiles(shipped, "*", SearchOption.AllDirectories)
            Dim copy As String = target & shippedFile.Substring(shipped.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            File.Copy(shippedFile, copy, True)
        Next
        InitRedim()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If made IsNot Nothing Then Directory.Delete(made, True)
    End Sub
End Class

''' <summary>
''' The menu screens, each job through the client's own input handlers, from a first start (no
''' config.json). Answers from the server come in through the client's dispatcher.
''' </summary>
<Collection("Menu screens")>
Public Class MenuScreenTests
    Implements IClassFixture(Of ServerEnd), IDisposable

    Private ReadOnly configFile As String = Path.Combine(GetAppPath(), "data files", "config.json")
    Private ReadOnly server As ServerEnd

    Public Sub New(server As ServerEnd)
        Me.server = server
        File.Delete(configFile)
        File_LoadUI()
        File_LoadButton()
        Load_GameOptions()
        Load_FileLanguage()
        InitMessages()
        GameNotify.Text = ""
    End Sub

    <Fact>
    Public Sub SaveUsernameIsWrittenAtLoginAndFilledInAtTheNextStart()
        idDialogue = "tester"
        Click(AddressOf modUI_Login.Input_MenuLogin, BUTTON_LOGIN_SAVEUSER)
        Receive(ServerPackets.SLoginOk, 1US, CByte(0))      ' my index, class

        idDialogue = ""
        Load_GameOptions()
        Assert.Equal("tester", idDialogue)
    End Sub

    <Fact>
    Public Sub RegisterRefusesAShortNameWithTheClientsMessage()
        Captcha = CreateCaptcha()
        RegisterStr = {Nothing, "ab", "me@mail.example", "secret123", "secret123", Captcha.ToUpper()}
        TermsOfServiceBool = True

        Click(AddressOf modUI_Register.Input_MenuRegister, 89)

        Assert.Equal("The account needs at least 4 characters.", GameNotify.Text)
    End Sub

    <Fact>
    Public Sub ResetPasswordSendsTheEmailAndShowsTheAnswer()
        MenuGUIs = RenderState.ResetPassword
        ResetPassStr(1) = "me@mail.example"

        Click(AddressOf modUI_ResetPassword.Input_MenuResetPassword, 364)

        Dim sent = server.Expect(ClientPackets.CResetPassword)
        Assert.Equal(CByte(MyLanguage.EN), sent.ReadByte())
        sent.ReadString()                                   ' client version
        sent.ReadUShort()                                   ' game version
        sent.ReadByte()
        Assert.Equal("me@mail.example", sent.ReadString())
        Assert.True(GameNotify.Waiting)

        Receive(ServerPackets.SClose, CUShort(UIEnum.RESETPASSWORD), 0, "A new password was sent.")
        Assert.Equal("A new password was sent.", GameNotify.Text)
        Assert.Equal(CByte(RenderState.Account), MenuGUIs)
        Assert.False(GameNotify.Waiting)
    End Sub

    ''' <summary>
    ''' New on an empty slot asks for the class list; the class the screen shows at the start (1) is
    ''' loaded from it, so Create sends it without a class button clicked.
    ''' </summary>
    <Fact>
    Public Sub CreateCharacterSendsTheChoicesFromTheClassList()
        Max_Classes = 0
        createChar = New createCharRec With {.ClassSelect = 1}  ' as the client's start leaves it
        SelectedChar = 1 : CharData(1) = Nothing
        Click(AddressOf modUI_Characters.Input_MenuCharacters, 41)
        server.Expect(ClientPackets.CRequestNewChar)
        Dim b As New ByteBuffer
        b.WriteByte(1)                                      ' one class
        b.WriteString("Knight")
        For i = 1 To 6 : b.WriteByte(5) : Next
        For i = 1 To 3 : b.WriteLong(100) : Next
        WriteSprites(b, 2)
        WriteSprites(b, 3)
        b.WriteByte(2)                                      ' hair tints
        For i = 1 To 2
            b.WriteString("Tint" & i)
            b.WriteString("10;20;30;255;")
            b.WriteBoolean(False)
        Next
        Receive(ServerPackets.SClassesData, b.ToArray())
        WaitChar = False
        charDialogue = "Mira"

        For Each pressed In {BUTTON_NEWCHARSEXFEMALE, BUTTON_NEWCHARPIC,
                            BUTTON_NEWCHARHAIR, BUTTON_NEWCHARHAIR, BUTTON_NEWCHARHAIRTINT + 1, BUTTON_NEWCHARCONFIRM}
            Click(AddressOf modUI_CreateCharacter.Input_MenuCreateCharacter, pressed)
        Next

        Dim sent = server.Expect(ClientPackets.CAddChar)
        Assert.Equal("Mira", sent.ReadString())
        Assert.Equal(CByte(1), sent.ReadByte())             ' female
        Assert.Equal(CByte(1), sent.ReadByte())             ' class
        Assert.Equal(CUShort(2), sent.ReadUShort())         ' sprite
        Assert.Equal(CUShort(3), sent.ReadUShort())         ' the class's last hair
        Assert.Equal(CUShort(2), sent.ReadUShort())         ' hair tint
        Assert.Equal("EN", sent.ReadString())
    End Sub

    ''' <summary>Back on the creation screen returns to the login screen, the connection kept for the next login.</summary>
    <Fact>
    Public Sub BackOnTheCreationScreenReturnsToTheLoginScreen()
        MenuGUIs = RenderState.CreateChar
        WaitChar = False
        Click(AddressOf modUI_CreateCharacter.Input_MenuCreateCharacter, BUTTON_NEWCHARBACK)
        Assert.Equal(CByte(RenderState.Menu), MenuGUIs)
        Assert.True(IsConnected())
    End Sub

    <Fact>
    Public Sub SettingsAreWrittenToConfigWhenACharacterEntersTheGameAndReadAtTheNextStart()
        Click(AddressOf modUI_Login.Input_MenuLogin, BUTTON_LOGIN_OPTIONS)
        Assert.Equal(CByte(RenderState.Settings), MenuGUIs)
        For Each pressed In {149, 152, 201, 203, 160}          ' Español, smaller, game cursor, JPG, save
            Click(AddressOf modUI_Settings.Input_MenuSettings, pressed)
        Next
        Receive(ServerPackets.SLoginOk, 1US, CByte(0))         ' a character enters the game

        Options = Nothing
        Load_GameOptions()
        Assert.Equal("ES", Options.Lang)
        Assert.Equal(CByte(5), Options.Resolution)
        Assert.False(Options.WindowsCursor)
        Assert.Equal(".JPG", Options.ScreenShotFormat)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(configFile)
    End Sub

    ' A press and a release of the left button on a menu button, as Input_Menu passes them.
    Private Sub Click(handler As Action(Of Integer, Byte, Byte), buttonNum As Integer)
        handler(buttonNum, MOUSE.Left, ButtonInputState.Down)
        handler(buttonNum, MOUSE.Left, ButtonInputState.Up)
    End Sub

    Private Shared Sub WriteSprites(b As ByteBuffer, count As Byte)
        b.WriteByte(count)
        For i = 1 To count
            b.WriteString("Look" & i)
            For Each look In {i, i + 10, i, i + 10}       ' male, female, male face, female face
                b.WriteInteger(look)
            Next
            b.WriteBoolean(False)
        Next
    End Sub
End Class

''' <summary>The client's start: its main window shown while the logo waits for the textures to load.</summary>
<Collection("Menu screens")>
Public Class StartTests
    Private Shared ReadOnly Kept As New List(Of System.Net.Sockets.TcpClient)

    <Fact>
    Public Sub MainWindowShownOnTheLogoPicksTheKnightMakesTheFoldersAndConnects()
        Dim dataFiles = Path.Combine(GetAppPath(), "data files")
        Dim folders = {"music", "maps", "sound"}.Select(Function(name) Path.Combine(dataFiles, name)).ToArray()
        For Each folder In folders.Where(AddressOf Directory.Exists) : Directory.Delete(folder, True) : Next
        Dim found = Directory.GetDirectories(dataFiles, "*", SearchOption.AllDirectories)
        Dim listener As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        listener.Start()
        Connection.IP = "127.0.0.1"
        Connection.Port = CType(listener.LocalEndpoint, System.Net.IPEndPoint).Port
        PlayerSocket = Nothing
        createChar.ClassSelect = 0
        MenuState(RenderState.Logo)
        Dim window = Global.ORPGClient.My.MyProject.Forms.frmMainGame
        window.Visible = True                                   ' as UpdateUI shows it once frmmaingamevisible is set
        Dim accepting = listener.AcceptTcpClientAsync()
        Assert.True(accepting.Wait(5000))
        Dim peer = accepting.Result
        Kept.Add(peer)                                          ' left open, as the test server ends are
        peer.Client.Blocking = True : peer.ReceiveTimeout = 5000
        Assert.True(peer.GetStream().Read(New Byte(7) {}, 0, 8) > 0)   ' the client's first message: its connection is made
        window.tmrConnect.Enabled = False : window.Visible = False      ' closing the window would end the game
        listener.Stop()
        PlayerSocket = Nothing
        Assert.Equal(1, createChar.ClassSelect)
        Assert.Equal(CInt(RenderState.Menu), CInt(MenuGUIs))
        Assert.All(folders, Sub(folder) Assert.True(Directory.Exists(folder)))
        ' The folders made here go again: a lower-case graphics/gui left beside the shipped GUI kept a later test's light editor from showing.
        For Each made In Directory.GetDirectories(dataFiles, "*", SearchOption.AllDirectories).Except(found).OrderByDescending(Function(f) f.Length)
            If Directory.Exists(made) Then Directory.Delete(made, True)
        Next
    End Sub

    <Fact>
    Public Sub ServerClosingTheConnectionSendsTheClientBackToTheMenu()
        Using server As New ServerEnd()
            InGame = False
            MenuGUIs = RenderState.Characters
            server.Peer.Close()
            Dim waited = Stopwatch.StartNew()
            While MenuGUIs <> RenderState.Menu AndAlso waited.ElapsedMilliseconds < 5000
                Threading.Thread.Sleep(50)
            End While
            Assert.Equal(CInt(RenderState.Menu), CInt(MenuGUIs))
        End Using
    End Sub
End Class

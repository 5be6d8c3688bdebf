Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit
Imports ORPGClient

' The client keeps its game state in modules, so its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The server's end of the client's one connection, while these tests run: a socket on this machine
''' that reads what the client sends. Other test classes connect the client to their own end, so it
''' is taken over here, and let go at the end, for the next class to connect anew. The end stays open:
''' a dropped connection sends the client down its disconnect path (log out, internet check).
''' </summary>
Public Class ServerEnd
    Implements IDisposable

    Private Shared ReadOnly Ends As New List(Of TcpClient)
    Public ReadOnly Peer As TcpClient

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Connection.IP = "127.0.0.1"
        Connection.Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        PlayerSocket = Nothing
        Connect()
        Dim accepting = listener.AcceptTcpClientAsync()
        Assert.True(accepting.Wait(5000))
        Peer = accepting.Result
        Ends.Add(Peer)
        listener.Stop()
        Peer.ReceiveTimeout = 5000
        Expect(ClientPackets.CClientRevision)
    End Sub

    ''' <summary>Reads what the client sent up to the given message, and returns its fields.</summary>
    Public Function Expect(number As ClientPackets) As ByteBuffer
        Dim stream = Peer.GetStream()
        Do
            Dim head(7) As Byte, got As Integer = 0
            While got < 8 : got += stream.Read(head, got, 8 - got) : End While
            Dim body(CInt(BitConverter.ToInt64(head, 0)) - 1) As Byte
            got = 0
            While got < body.Length : got += stream.Read(body, got, body.Length - got) : End While
            Dim fields As New ByteBuffer
            fields.WriteBytes(body)
            If fields.ReadLong() = number Then Return fields
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        PlayerSocket = Nothing
    End Sub
End Class

''' <summary>
''' What follows the login, through the client's own code: the messages a game server sends go
''' through the client's dispatch (HandleData), and what the client sends is read at the server's end.
''' </summary>
Public Class InGameTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd

    Public Sub New(server As ServerEnd)
        Me.server = server
        Dim layout As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "interface")
        InitRedim()
        InitMessages()
        GUIWindow = LoadJSON(Of GUIWindowRec())(Path.Combine(layout, "gui.cfg"))
        Buttons = LoadJSON(Of ButtonRec())(Path.Combine(layout, "button.cfg"))
    End Sub

    ''' <summary>
    ''' Hands one server message to the client's dispatch: its number, then each field written as
    ''' its type (UShort, Byte, Boolean, Integer, String or raw bytes).
    ''' </summary>
    Private Shared Sub Receive(number As ServerPackets, ParamArray fields As Object())
        Using body As New ByteBuffer, frame As New ByteBuffer
            body.WriteLong(number)
            For Each field In fields
                Select Case True
                    Case TypeOf field Is UShort : body.WriteUShort(CUShort(field))
                    Case TypeOf field Is Byte : body.WriteByte(CByte(field))
                    Case TypeOf field Is Boolean : body.WriteBoolean(CBool(field))
                    Case TypeOf field Is Integer : body.WriteInteger(CInt(field))
                    Case TypeOf field Is String : body.WriteString(CStr(field))
                    Case Else : body.WriteBytes(CType(field, Byte()))
                End Select
            Next
            frame.WriteLong(body.Length)
            frame.WriteBytes(body.ToArray())
            HandleData(frame.ToArray())
        End Using
    End Sub

    ''' <summary>A 20 x 15 map with one blocked tile at (10, 7).</summary>
    Private Shared Sub MakeMap(revision As Integer)
        ClearMap()
        Map.Name = "Test"
        Map.Revision = revision
        Map.MaxX = 19
        Map.MaxY = 14
        ReDim Map.Tile(Map.MaxX, Map.MaxY)
        Map.Tile(10, 7).Type = TileType.Blocked
    End Sub

    <Fact>
    Public Sub JoinSequenceTakesTheClientIntoTheGameOnTheSentMap()
        ClearPlayer(1)
        MakeMap(1)
        Dim mapBytes As New ByteBuffer
        MapData(mapBytes, True)
        MapCacheData(mapBytes, True)
        ClearMap()
        InGame = False

        Receive(ServerPackets.SLoginOk, 1US, CByte(3))
        Receive(ServerPackets.SMapData, True, 1, mapBytes.ToArray())
        Receive(ServerPackets.SJoinGame, 1US)

        Assert.Equal(1, MyIndex)
        Assert.True(InGame)
        Assert.Equal(1, Map.Revision)
        Assert.Equal(TileType.Blocked, CType(Map.Tile(10, 7).Type, TileType))
    End Sub

    <Fact>
    Public Sub WalkingSendsTheStepAndStopsAtABlockedTile()
        MakeMap(1)
        ClearPlayer(1)
        Player(1).SetName("Strider")
        MyIndex = 1
        SelectedChar = 1
        InGame = True
        SetPlayerX(1, 8)
        SetPlayerY(1, 7)

        DirRight = True
        CheckMovement()
        DirRight = False
        Dim move = server.Expect(ClientPackets.CPlayerMove)
        Assert.Equal(CByte(DIR_RIGHT), move.ReadByte())
        move.ReadBoolean()
        Assert.Equal(8, CInt(move.ReadVector2().x))
        Assert.Equal(9, GetPlayerX(1))

        ' The next tile to the right is blocked.
        Assert.True(CheckDirection(DIR_RIGHT))
        Assert.False(CheckDirection(DIR_DOWN))
    End Sub

    <Fact>
    Public Sub ChatLineIsSentAndItsEchoLandsInTheChatBox()
        MyIndex = 1
        InGame = True
        Options.Resolution = 7                ' the default, where the chat box is as wide as its window
        GameFont = {Nothing, New SFML.Graphics.Font(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "calibri.ttf"))}
        UnicodeText = "hello there"
        HandlePressEnter()
        Dim codes = server.Expect(ClientPackets.CSayMsg).ReadString()
        Assert.Equal("hello there", String.Concat(codes.Split(";"c).Where(Function(c) c <> "").Select(Function(c) ChrW(CInt(c)))))

        Receive(ServerPackets.SSayMsg, 1US, "[Map]Strider: ", codes, "255;255;255;255;", True, CByte(0), False)

        Assert.Equal("[Map]Strider: hello there", Chat(1).Text)
    End Sub

    <Fact>
    Public Sub EscapeMenuLogOutButtonSendsTheLogOut()
        MyIndex = 1
        InGame = True
        MenuGUIs = 11
        OnChat = False
        GraphicFiles(13).Max = 1              ' the button sprite the layout uses
        ' Log out is the menu's fourth button (a wrong slot would click another choice).
        Assert.Equal(443, GUIWindow(UIEnum.ESCAPEMENU).button(4))
        Input_EscapeKey()
        Dim logOut = GetButtonPosition(UIEnum.ESCAPEMENU, 443)
        GlobalX = logOut.x + 5
        GlobalY = logOut.y + 5
        Input_EscapeMenu(1, InputTypes.MouseDown)
        Input_EscapeMenu(1, InputTypes.MouseUp)
        server.Expect(ClientPackets.LogOut)
    End Sub
End Class

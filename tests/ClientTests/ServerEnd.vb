Imports System.Net
Imports System.Net.Sockets
Imports Xunit
Imports ORPGClient

' The client keeps its game state in modules, so its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The server's end of the client's one connection, while a test class runs: a socket on this
''' machine that reads what the client sends. Other test classes connect the client to their own end,
''' so it is taken over here, and let go at the end, for the next class to connect anew. The end stays
''' open: a dropped connection sends the client down its disconnect path (log out, internet check).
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
        ' The client's globals (with the forms they hold) made on this thread, as at its start: first
        ' met on the connect callback's thread, their forms may fail to be made there.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(modGlobals).TypeHandle)
        Connect()
        Dim accepting = listener.AcceptTcpClientAsync()
        Assert.True(accepting.Wait(5000))
        Peer = accepting.Result
        Ends.Add(Peer)
        listener.Stop()
        Peer.Client.Blocking = True                         ' Mono may hand the accepted socket on non-blocking
        Peer.ReceiveTimeout = 5000
        Expect(ClientPackets.CClientRevision)
    End Sub

    ''' <summary>The fields of the next message of that number the client sent; a refused number met first fails.</summary>
    Public Function Expect(number As ClientPackets, Optional refused As ClientPackets = 0) As ByteBuffer
        Do
            Dim fields = NextSent()
            Dim sent = fields.ReadLong()
            Assert.True(refused = 0 OrElse sent <> refused, $"the client sent {refused}")
            If sent = number Then Return fields
        Loop
    End Function

    ''' <summary>The next message the client sent, from its number on.</summary>
    Public Function NextSent() As ByteBuffer
        Dim stream = Peer.GetStream()
        Dim head(7) As Byte, got As Integer
        While got < 8 : got += stream.Read(head, got, 8 - got) : End While
        Dim body(CInt(BitConverter.ToInt64(head, 0)) - 1) As Byte
        got = 0
        While got < body.Length : got += stream.Read(body, got, body.Length - got) : End While
        Dim fields As New ByteBuffer
        fields.WriteBytes(body)
        Return fields
    End Function

    ''' <summary>Drops what earlier tests of the class left unread.</summary>
    Public Sub Skip()
        Threading.Thread.Sleep(100)
        While Peer.Available > 0
            Peer.GetStream().Read(New Byte(Peer.Available - 1) {}, 0, Peer.Available)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        PlayerSocket = Nothing
    End Sub
End Class

Public Module ServerMessages
    ''' <summary>The client's tables and message handlers made anew, and the shipped window layout read, as at its start.</summary>
    Public Sub StartInTheGame()
        Dim layout As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "interface")
        InitRedim()
        InitMessages()
        GUIWindow = LoadJSON(Of GUIWindowRec())(IO.Path.Combine(layout, "gui.cfg"))
        Buttons = LoadJSON(Of ButtonRec())(IO.Path.Combine(layout, "button.cfg"))
    End Sub

    ''' <summary>The shipped font data (fonts/font.dat) put where the client reads it, and read by its LoadFileFont.</summary>
    Public Sub LoadShippedFontData()
        Dim fonts As String = IO.Path.Combine(GetAppPath(), "data files", "data", "fonts")
        IO.Directory.CreateDirectory(fonts)
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "fonts", "font.dat"), IO.Path.Combine(fonts, "font.dat"), True)
        LoadFileFont()
    End Sub

    ''' <summary>The shipped texts (language/*/text*.lang) put where the client reads them, and read by its Load_FileLanguage.</summary>
    Public Sub LoadShippedTexts()
        Dim shipped As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "language")
        For Each file In IO.Directory.GetFiles(shipped, "text*.lang", IO.SearchOption.AllDirectories)
            Dim copy As String = IO.Path.Combine(GetAppPath(), "data files", "data", "language") & file.Substring(shipped.Length)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(copy))
            IO.File.Copy(file, copy, True)
        Next
        Load_FileLanguage()
    End Sub

    ''' <summary>Moves the mouse to x, y, as the game window hands the move on.</summary>
    Public Sub MoveMouseTo(x As Integer, y As Integer)
        GlobalX = x
        GlobalY = y
        HandleMouseMove(x, y, 0)
    End Sub

    ''' <summary>Moves the mouse to x, y and runs a press and release of the left button there, as the game window gets them.</summary>
    Public Sub ClickAt(x As Integer, y As Integer)
        MoveMouseTo(x, y)
        HandleMouseDown(1)
        HandleMouseUp(1)
    End Sub

    ''' <summary>
    ''' Hands one server message to the client's dispatch (HandleData): its number, then each field
    ''' written as its type (UShort, Short, Byte, Boolean, Integer, String or raw bytes).
    ''' </summary>
    Public Sub Receive(number As ServerPackets, ParamArray fields As Object())
        Using body As New ByteBuffer, frame As New ByteBuffer
            body.WriteLong(number)
            For Each field In fields
                Select Case True
                    Case TypeOf field Is UShort : body.WriteUShort(CUShort(field))
                    Case TypeOf field Is Short : body.WriteShort(CShort(field))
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
End Module

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit
Imports ORPGClient

''' <summary>
''' The shop, bank and trade jobs through the client's own code: the server's messages go through
''' its dispatch (HandleData), and what the client sends is read back at this end of its connection.
''' </summary>
Public Class EconomyTests
    Private Const Gold As UShort = 8
    Private Shared peer As TcpClient

    Public Sub New()
        Dim layout As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "interface")
        InitRedim()
        InitMessages()
        GUIWindow = LoadJSON(Of GUIWindowRec())(Path.Combine(layout, "gui.cfg"))
        Buttons = LoadJSON(Of ButtonRec())(Path.Combine(layout, "button.cfg"))
        MyIndex = 1
        ReDim Tex_UI(233)                          ' the window sprites the bank and trade windows load
        Item(Gold).Name = "Gold"
        Item(Gold).Stackable = True
        If peer IsNot Nothing Then Return
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Connection.IP = "127.0.0.1"
        Connection.Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        PlayerSocket = Nothing                              ' a connection left by other tests stays theirs
        Connect()
        peer = listener.AcceptTcpClient()
        listener.Stop()
        peer.ReceiveTimeout = 5000
        Assert.Equal(CLng(ClientPackets.CClientRevision), NextSent().ReadLong())
    End Sub

    <Fact>
    Public Sub BankSentByTheServerOpensAndDepositSendsTheBagSlot()
        Receive(ServerPackets.SBank, 0US, 0US, Enumerable.Range(1, 64).SelectMany(Function(i) Slot(0, 0, i)).ToArray())
        Assert.True(InBank)
        Receive(ServerPackets.SPlayerInvUpdate, CByte(3), 4US, 1US, CByte(0), False)
        SelectedInvSlot = 3

        TryDepositItem(False)

        Dim sent = NextSent()
        Assert.Equal(CLng(ClientPackets.CDepositItem), sent.ReadLong())
        Assert.Equal(CByte(3), sent.ReadByte())
        Assert.Equal(1L, sent.ReadLong())
        Send_CloseBank()
        Assert.Equal(CLng(ClientPackets.CCloseBank), NextSent().ReadLong())
    End Sub

    <Fact>
    Public Sub TradeAcceptedOnceIsNotSentAgain()
        Player(2).Name = "Byron"
        Receive(ServerPackets.SOpenUI, CUShort(UIEnum.TRADE), 2, "")
        Assert.True(InTrade)
        Assert.Equal("Byron", Tradername)

        AcceptTrade()
        Assert.Equal(CLng(ClientPackets.CAcceptTrade), NextSent().ReadLong())
        Receive(ServerPackets.STradeStatus, "Sella", CByte(2))
        AcceptTrade()
        DeclineTrade()

        Assert.Equal(CLng(ClientPackets.CDeclineTrade), NextSent().ReadLong())
        Receive(ServerPackets.SClose, CUShort(UIEnum.TRADE), 0, "")
        Assert.False(InTrade)
    End Sub

    <Fact>
    Public Sub TradeInvitationIsAnsweredWithItsTypeOnEscape()
        dialogueIndex = 0
        Receive(ServerPackets.SPlayerInvite, CByte(3), "Sella")
        Assert.Equal(1, dialogueIndex)
        CurGUI = UIEnum.CUSTOMDIALOGUE

        Input_EscapeKey()

        Dim sent = NextSent()
        Assert.Equal(CLng(ClientPackets.ReplyPlayerInvitation), sent.ReadLong())
        Assert.Equal(CByte(3), sent.ReadByte())
        Assert.False(sent.ReadBoolean())
    End Sub

    Private Shared Function Slot(num As UShort, value As UShort, index As Integer) As Byte()
        Dim b As New ByteBuffer
        b.WriteUShort(num)
        b.WriteUShort(value)
        b.WriteByte(CByte(index))
        Return b.ToArray()
    End Function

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

    ''' <summary>The next message the client sent.</summary>
    Private Shared Function NextSent() As ByteBuffer
        Dim stream = peer.GetStream()
        Dim head(7) As Byte, got As Integer
        While got < 8 : got += stream.Read(head, got, 8 - got) : End While
        Dim body(CInt(BitConverter.ToInt64(head, 0)) - 1) As Byte
        got = 0
        While got < body.Length : got += stream.Read(body, got, body.Length - got) : End While
        Dim fields As New ByteBuffer
        fields.WriteBytes(body)
        Return fields
    End Function
End Class

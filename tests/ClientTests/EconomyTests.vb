Imports System.IO
Imports Xunit
Imports ORPGClient

''' <summary>
''' The shop, bank and trade jobs through the client's own code: the server's messages go through
''' its dispatch (HandleData), and what the client sends is read back at this end of its connection.
''' </summary>
Public Class EconomyTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd
    Private Const Gold As UShort = 8

    Public Sub New(server As ServerEnd)
        Me.server = server
        Dim layout As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "interface")
        InitRedim()
        InitMessages()
        GUIWindow = LoadJSON(Of GUIWindowRec())(Path.Combine(layout, "gui.cfg"))
        Buttons = LoadJSON(Of ButtonRec())(Path.Combine(layout, "button.cfg"))
        MyIndex = 1
        ReDim Tex_UI(233)                          ' the window sprites the bank and trade windows load
        Item(Gold).Name = "Gold"
        Item(Gold).Stackable = True
    End Sub

    <Fact>
    Public Sub BankSentByTheServerOpensAndDepositSendsTheBagSlot()
        Receive(ServerPackets.SBank, 0US, 0US, Enumerable.Range(1, 64).SelectMany(Function(i) Slot(0, 0, i)).ToArray())
        Assert.True(InBank)
        Receive(ServerPackets.SPlayerInvUpdate, CByte(3), 4US, 1US, CByte(0), False)
        SelectedInvSlot = 3

        TryDepositItem(False)

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CDepositItem), sent.ReadLong())
        Assert.Equal(CByte(3), sent.ReadByte())
        Assert.Equal(1L, sent.ReadLong())
        Send_CloseBank()
        Assert.Equal(CLng(ClientPackets.CCloseBank), server.NextSent().ReadLong())
        Receive(ServerPackets.SClose, CUShort(UIEnum.BANK), 0, "")
        Assert.False(InBank)
    End Sub

    <Fact>
    Public Sub TradeAcceptedOnceIsNotSentAgain()
        Player(2).Name = "Byron"
        Receive(ServerPackets.SOpenUI, CUShort(UIEnum.TRADE), 2, "")
        Assert.True(InTrade)
        Assert.Equal("Byron", Tradername)

        AcceptTrade()
        Assert.Equal(CLng(ClientPackets.CAcceptTrade), server.NextSent().ReadLong())
        Receive(ServerPackets.STradeStatus, "Sella", CByte(2))
        AcceptTrade()
        DeclineTrade()

        Assert.Equal(CLng(ClientPackets.CDeclineTrade), server.NextSent().ReadLong())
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

        Dim sent = server.NextSent()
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

End Class

Imports Xunit
Imports ORPGClient

''' <summary>
''' The party, friends, block list, duel and game-window jobs through the client's own code: the
''' server's messages go through its dispatch (HandleData), and what the client sends is read back
''' at this end of its connection.
''' </summary>
Public Class SocialTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd

    Public Sub New(server As ServerEnd)
        Me.server = server
        StartInTheGame()
        MyIndex = 1
        Player(1).SetName("Alder")
        dialogueIndex = 0
        server.Skip()
    End Sub

    <Fact>
    Public Sub PartyFromTheServerIsLeftThroughThePartyWindow()
        Receive(ServerPackets.SPartyUpdate, True, 1US, CByte(0), 1US, CByte(0), False)
        Assert.Equal(1, CInt(Party.Leader))

        LeaveParty()

        Dim sent = server.Expect(ClientPackets.CButton)
        Assert.Equal(CUShort(UIEnum.PARTY), sent.ReadUShort())
        Assert.Equal(CByte(0), sent.ReadByte())
        Receive(ServerPackets.SPartyUpdate, False)
        Assert.Equal(0, CInt(Party.Leader))
    End Sub

    ''' <summary>
    ''' Find with no friend selected sends nothing; a click on the online friend's row (its name, as
    ''' wide as the shipped font data make it) selects it, and Find sends its list slot.
    ''' </summary>
    <Fact>
    Public Sub FindSendsTheListSlotOfTheClickedFriendAndRefusesNoSelection()
        Receive(ServerPackets.SPlayerBuddies, Buddies("Birch", True))
        BuddiesSelected = 0
        FindPlayerBuddies()
        LoadShippedFontData()
        Dim pos = GetUIPos(UIEnum.BUDDIES)
        GlobalX = CInt(pos.x + 47 * ScreenZoom) : GlobalY = CInt(pos.y + (27 + 18 + 5) * ScreenZoom)   ' the first row's name
        UI_Buddies.MouseInput(MOUSE.Left, InputTypes.MouseDown)

        FindPlayerBuddies()

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.UIBuddies), sent.ReadLong())
        Assert.Equal(CByte(2), sent.ReadByte())
        Assert.Equal(CByte(1), sent.ReadByte())
        BuddiesSelected = 0 : FontData(1).Font = New Byte(255) {}
    End Sub

    <Fact>
    Public Sub ABlockedPlayerIsNotAskedToBeAFriend()
        Receive(ServerPackets.SBlockList, True, CByte(1), "Cedar")
        Assert.True(IsPlayerBlocked("Cedar", False))

        AddPlayerBuddies(0, "Cedar")
        AddPlayerBuddies(0, "Birch")

        Dim sent = server.Expect(ClientPackets.UIBuddies)
        Assert.Equal(CByte(1), sent.ReadByte())
        Assert.Equal("Birch", sent.ReadString())
        Receive(ServerPackets.SBlockList, False, CByte(1), "")
    End Sub

    <Fact>
    Public Sub DuelRequestShowsTheRivalUntilDenied()
        Receive(ServerPackets.SSendPvP, Int64(PlayerPVP.Request), Int64(2))
        Assert.Equal(2, CInt(playerRival))
        Assert.True(GUIWindow(UIEnum.GUI_PVP).Visible)

        Receive(ServerPackets.SSendPvP, Int64(PlayerPVP.Deny), Int64(2))
        Assert.Equal(0, CInt(playerRival))
        Assert.False(GUIWindow(UIEnum.GUI_PVP).Visible)
    End Sub

    <Fact>
    Public Sub StrengthGameSendsItsScoreOnce()
        Receive(ServerPackets.SOpenUI, CUShort(UIEnum.STRENGTHGAME), 0, "")
        interfaceStrengthGameInstance.Increase()

        interfaceStrengthGameInstance.Finish(True)
        interfaceStrengthGameInstance.Increase()

        Dim sent = server.Expect(ClientPackets.CButton)
        Assert.Equal(CUShort(UIEnum.STRENGTHGAME), sent.ReadUShort())
        Assert.Equal(CByte(1), sent.ReadByte())
        Assert.Equal(5, sent.ReadInteger())          ' 3 points x 1.75
        Assert.Equal(3, CInt(interfaceStrengthGameInstance.score))
        CloseUI(UIEnum.STRENGTHGAME)
    End Sub

    <Fact>
    Public Sub SpinnerWheelTurnsToTheServersResultOnceClicked()
        Receive(ServerPackets.SOpenUI, CUShort(UIEnum.SPINNERWHEEL), 0, "2")
        Threading.Thread.Sleep(2100)                          ' a click counts 2 s after it opens
        Dim kept = GraphicFiles(13).Max
        GraphicFiles(13).Max = 1                              ' the button sprite start-up finds
        GlobalX = 0 : GlobalY = 0                             ' outside its button
        interfaceSpinnerWheelInstance.MouseUp(MOUSE.Left)
        For i = 1 To 72
            interfaceSpinnerWheelInstance.Rotate()
        Next
        Assert.False(interfaceSpinnerWheelInstance.result)   ' a full fast turn comes first
        For i = 1 To 11
            interfaceSpinnerWheelInstance.Rotate()
        Next
        Assert.True(interfaceSpinnerWheelInstance.result)    ' then it slowed to 2 x 5 degrees and stopped
        CloseUI(UIEnum.SPINNERWHEEL)
        GraphicFiles(13).Max = kept
    End Sub

    <Fact>
    Public Sub DungeonWindowFromTheServerSendsTheChosenDungeon()
        Receive(ServerPackets.SOpenUI, CUShort(UIEnum.DUNGEON), 0, "")
        Assert.True(GUIWindow(UIEnum.DUNGEON).Visible)

        Send_SelectMinigames(9, selectedMinigameType)

        Dim sent = server.Expect(ClientPackets.SelectMinigames)
        Assert.Equal(CByte(9), sent.ReadByte())
        CloseUI(UIEnum.DUNGEON)
    End Sub

    ''' <summary>SPlayerBuddies: entry 1 is the friend, the rest are empty; no one blocked.</summary>
    Private Shared Function Buddies(name As String, online As Boolean) As Byte()
        Using b As New ByteBuffer
            For i = 0 To 50
                b.WriteString(If(i = 1, name, ""))
                If i = 1 Then
                    b.WriteString("2026-01-01")
                    b.WriteByte(1) : b.WriteByte(0)
                    b.WriteUShort(1) : b.WriteUShort(1)
                    b.WriteString("255;255;255;255;")
                    b.WriteBoolean(online)
                    For p = 1 To Equipment.count - 1
                        b.WriteUShort(0)
                        b.WriteString("255;255;255;255;")
                    Next
                End If
                b.WriteString("")
            Next
            Return b.ToArray()
        End Using
    End Function

    Private Shared Function Int64(value As Long) As Byte()
        Return BitConverter.GetBytes(value)
    End Function

End Class

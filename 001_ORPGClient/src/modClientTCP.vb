Imports System.Net.Sockets
Imports ByteBuffer

Module modClientTCP
    Public PlayerSocket As TcpClient
    ''' <summary>
    ''' Set to True just before BeginConnect and cleared on every path out of ConnectCallback. While
    ''' it is True, Connect returns at once, so a second connection attempt cannot start while one
    ''' is still pending.
    ''' </summary>
    Private SckConnecting As Boolean
    Private PlayerBuffer As ByteBuffer = New ByteBuffer()
    Private asyncBuffs As New List(Of Byte())
    Private shouldHandleData As Boolean
    ''' <summary>
    ''' Obtained from PlayerSocket in ConnectCallback, then shared by the OnReceive read loop and by
    ''' SendData for every outgoing packet. Until the first successful connect it is Nothing, so a
    ''' SendData call at that point throws inside its Try and goes down the logout-or-menu recovery
    ''' path.
    ''' </summary>
    Private myStream As NetworkStream
    Private myReader As System.IO.StreamReader
    Private myWriter As System.IO.StreamWriter

    ''' <summary>
    ''' Receive buffer that every BeginRead in this module fills. Connect sizes it, and OnReceive
    ''' copies each chunk out of it before asking for the next read, so the same array can be reused
    ''' for the whole connection.
    ''' </summary>
    Private asyncBuff() As Byte

    ' ////////////////////////////////////////////////
    ' /////////////// Connect to Server //////////////
    ' ////////////////////////////////////////////////

    Public Sub Connect()

        ' Check to see if socket exists, and if so - try to disable it
        If Not IsNothing(PlayerSocket) Then
            Try
                ' Make sure they are disconnected
                If PlayerSocket.Connected Or SckConnecting Then
                    ' A socket that is connected, or still connecting, is kept as it is, so
                    ' repeated calls while online or mid-connect do nothing.
                    Exit Sub
                Else
                    ' Clean up the socket and continue
                    PlayerSocket.Close()
                    ' A closed TcpClient cannot be reused for a new connection, so the reference
                    ' is dropped and a new client is built below.
                    PlayerSocket = Nothing
                End If
            Catch ex As Exception
                ' A failure while tearing down the old socket is only logged. Execution still
                ' continues to create a fresh socket.
                GetExceptionInfo(ex, "", False)
            End Try
        End If

        Try
            ' Setup the socket, Packet Buffer and connect to the game server
            PlayerSocket = New TcpClient
            ' Both kernel buffers are set to 4096 bytes. NoDelay starts False here and is switched
            ' to True in ConnectCallback once the connection exists.
            PlayerSocket.ReceiveBufferSize = 4096
            PlayerSocket.SendBufferSize = 4096
            PlayerSocket.NoDelay = False
            ' ReDim with an upper bound of 8192 gives 8193 elements (indices 0 to 8192). Each
            ' BeginRead asks for at most 8192 bytes starting at offset 0.
            ReDim asyncBuff(8192)
            ' The flag has to be raised before BeginConnect. The callback can run on another
            ' thread before this method returns, and it clears the flag.
            SckConnecting = True
            ' BeginConnect returns immediately. ConnectCallback is called later on a thread-pool
            ' thread. The socket is passed as state, but the callback reads the PlayerSocket field
            ' instead.
            PlayerSocket.BeginConnect(Connection.IP, Connection.Port, New AsyncCallback(AddressOf ConnectCallback), PlayerSocket)

        Catch ex As Exception
            ' If BeginConnect throws synchronously, no callback will ever clear the flag, so it is
            ' cleared here to let a later Connect try again. The exception text is then shown in a
            ' message box.
            SckConnecting = False
            MsgBox($"Connected: {GetExceptionInfo(ex, "", False)}")
        End Try
    End Sub

    ''' <summary>
    ''' Completion handler for BeginConnect. It either finishes the connection setup (NoDelay,
    ''' stream, first read, revision packet) or clears SckConnecting and leaves, so a later Connect
    ''' can retry.
    ''' </summary>
    Public Sub ConnectCallback(ByVal asyncConnect As IAsyncResult)
        Try
            Try
                ' EndConnect rethrows a connection failure, such as a refused or timed-out
                ' connect, as a SocketException. That case returns quietly with the flag cleared
                ' and shows no message.
                PlayerSocket.EndConnect(asyncConnect)
            Catch ex As SocketException
                SckConnecting = False
                Exit Sub
            End Try
            ' Guards against a socket that completed EndConnect but does not report itself
            ' connected. The same quiet exit is taken.
            If PlayerSocket.Connected = False Then
                SckConnecting = False
                Exit Sub
            Else
                ' With the connection up, Nagle buffering is turned off so small game packets are
                ' written out without waiting to be combined.
                PlayerSocket.NoDelay = True
                myStream = PlayerSocket.GetStream()
                ' Starts the receive loop. OnReceive re-arms this same read after each chunk, so
                ' only one read is outstanding at a time.
                myStream.BeginRead(asyncBuff, 0, 8192, AddressOf OnReceive, Nothing)
                ' The flag is cleared only after the stream and first read are in place. A Connect
                ' call that sees it False then finds PlayerSocket.Connected True and still
                ' returns.
                SckConnecting = False
                ' The revision packet is the first thing sent on every new connection, and only if
                ' the socket still reports connected.
                If IsConnected() Then Send_ClientRevision()
            End If
        Catch ex As Exception
            ' Any other failure during setup stops the main form's connect timer and tears the
            ' game down through DestroyGame, instead of just allowing a retry.
            SckConnecting = False
            frmMainGame.tmrConnect.Enabled = False
            DestroyGame()
        End Try
    End Sub

    ''' <summary>
    ''' Read-loop callback. It finishes the pending read, hands a copy of the received bytes to
    ''' HandleData, then starts the next read. On a closed stream, a zero-byte read or any error, it
    ''' sends the player to logout or the menu instead of re-arming.
    ''' </summary>
    Public Sub OnReceive(ByVal ar As IAsyncResult)
        Try
            ' Returning here does not start another read, so the receive loop ends silently once
            ' the stream can no longer be read.
            If Not myStream.CanRead Then Return

            Dim numBytesRead As Integer
            Dim RecData() As Byte
            Try
                ' EndRead returns how many bytes were placed at the start of asyncBuff. An
                ' IOException here, for example a reset connection, ends the loop.
                numBytesRead = myStream.EndRead(ar)
            Catch ex As IO.IOException
                ' The recovery depends on where the player is: in game it logs the player out,
                ' otherwise it goes back to the menu. The same two-way choice appears on every
                ' failure path in this module.
                If InGame Then
                    Call PlayerLogOut()
                Else
                    BackToMenu()
                End If

                CheckInternetConnection(True)
                Exit Sub
            End Try

            ' The chunk is copied into an array of exactly the received length, so HandleData
            ' never sees stale bytes left in asyncBuff from a longer earlier read. For example,
            ' 300 bytes read gives RecData indices 0 to 299. For 0 bytes the bound is -1, which
            ' yields an empty array.
            ReDim RecData(numBytesRead - 1)
            Buffer.BlockCopy(asyncBuff, 0, RecData, 0, numBytesRead)

            ' The Integer count is used as a Boolean: any nonzero count is True. A count of 0
            ' means the remote side closed the stream.
            If numBytesRead Then
                ' HandleData runs before the next read is issued, so chunks are processed one at a
                ' time and in arrival order. Chunk boundaries follow TCP reads, not packet
                ' boundaries.
                HandleData(RecData)
                myStream.BeginRead(asyncBuff, 0, 8192, AddressOf OnReceive, Nothing)
            Else
                ' A zero-byte read is the normal end-of-stream signal from NetworkStream. No
                ' further read is started, and the player is moved out of the game or back to the
                ' menu.
                If InGame Then
                    Call PlayerLogOut()
                Else
                    Call BackToMenu()
                End If
            End If
        Catch ex As Exception
            ' Any unexpected error, including one thrown from HandleData, stops the loop with the
            ' same recovery. Internet connectivity is then checked and the exception is logged
            ' under this method's name.
            If InGame Then
                Call PlayerLogOut()
            Else
                Call BackToMenu()
            End If
            CheckInternetConnection(True)

            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reports connection state without throwing when no socket has been created yet.
    ''' </summary>
    Public Function IsConnected() As Boolean

        If IsNothing(PlayerSocket) Then
            Return False
        End If

        ' TcpClient.Connected reflects the socket state as of the last I/O operation, so it can
        ' stay True for a short time after the peer has gone away.
        Return PlayerSocket.Connected
    End Function

    ''' <summary>
    ''' Sends one packet. It writes the payload length with WriteLong, then the payload itself, to
    ''' the shared stream. A write failure triggers logout or return to the menu, so callers do not
    ''' handle send errors themselves.
    ''' </summary>
    Public Sub SendData(bytes As Byte())
        Dim Error_ As Boolean
        Try
            Using buffer = New ByteBuffer()
                ' The prefix counts only the payload bytes, not the prefix. A 10-byte packet goes
                ' out as the WriteLong value 10 followed by those 10 bytes, which lets the
                ' receiver split the byte stream back into packets.
                buffer.WriteLong(bytes.Length())
                buffer.WriteBytes(bytes)
                Try
                    ' The write is synchronous on the calling thread and uses the same stream that
                    ' the OnReceive loop reads from.
                    myStream.Write(buffer.ToArray(), 0, buffer.ToArray().Length)
                Catch ex As IO.IOException
                    ' An IOException from the write is not logged. It only marks the send as
                    ' failed.
                    Error_ = True
                End Try
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            ' Other exceptions, including a Nothing stream before any connection, are logged and
            ' also treated as a failed send.
            Error_ = True
        End Try

        ' Recovery runs after the Using block has disposed the buffer. In game it logs the player
        ' out, otherwise it returns to the menu, and in both cases it checks the internet
        ' connection.
        If Error_ Then
            If InGame Then
                Call PlayerLogOut()
            Else
                Call BackToMenu()
            End If
            CheckInternetConnection(True)
        End If
    End Sub

    ''' <summary>
    ''' Registration packet. After the ClientPackets id, every field goes through CheckPacket in a
    ''' fixed order: name, password, repeated password, email, terms flag, client language as a
    ''' byte, and region. Any exception returns to the menu and shows a "Cannot create account"
    ''' notice.
    ''' </summary>
    Sub SendNewAccount(ByVal Name As String, ByVal Password As String, ByVal rePassword As String, ByVal Email As String)
        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CRegister)
                CheckPacket(BuildData, Name, True)
                CheckPacket(BuildData, Password, True)
                CheckPacket(BuildData, rePassword, True)
                CheckPacket(BuildData, Email, True)
                CheckPacket(BuildData, TermsOfServiceBool, True)
                CheckPacket(BuildData, CByte(GetClientLanguage()), True)
                CheckPacket(BuildData, clientRegion, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            Call BackToMenu()
            CreateGameNotify("Cannot create account", False)
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Login packet. The ClientInfoData header comes right after the id, as in the change-password,
    ''' reset-password and get-username packets, followed by the credentials, the IsSteam flag and
    ''' the region.
    ''' </summary>
    Sub Send_Login(ByVal username As String, ByVal password As String)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CLogIn)
                ClientInfoData(BuildData)
                BuildData.WriteString(username)
                BuildData.WriteString(password)
                BuildData.WriteBoolean(IsSteam)
                BuildData.WriteString(clientRegion)
                SendData(BuildData.ToArray)
            End Using
            ' The sign-in counter is bumped whenever the packet was built. SendData handles its
            ' own errors, so a failed write still counts.
            signinCooldownTime += 1
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Character creation packet. Sex and class are single bytes. The Integer sprite, hair and hair
    ''' tint values are written as UShort fields, followed by the options language string.
    ''' </summary>
    Public Sub Send_AddChar(name As String, sex As Byte, classNum As Byte, sprite As Integer, hair As Integer, hairTint As Integer)
        ' Send the prompt
        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CAddChar)
                buffer.WriteString(name)
                buffer.WriteByte(sex)
                buffer.WriteByte(classNum)
                buffer.WriteUShort(sprite)
                buffer.WriteUShort(hair)
                buffer.WriteUShort(hairTint)
                buffer.WriteString(Options.Lang)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub Send_UseChar()

    End Sub

    ''' <summary>
    ''' Sends the text under the CSayMsg id, while SayMsg below sends CPlayerMsg. The text is passed
    ''' through Conv_Uni and trimmed, and the MoveChat byte is appended after it.
    ''' </summary>
    Public Sub PlayerMsg(ByVal Text As String)
        ' Send the message
        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CSayMsg)
                buffer.WriteString(Trim$(Conv_Uni(Text)))
                buffer.WriteByte(MoveChat)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Ends a fishing session. It reports FishingCount, FishingPos, FishingFail and FishingTime,
    ''' then resets the local fishing state.
    ''' </summary>
    Sub Send_ProfessionEnd()
        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.ProfessionEnd)
                CheckPacket(BuildData, FishingCount, True)
                CheckPacket(BuildData, FishingPos, True)
                CheckPacket(BuildData, FishingFail, True)
                CheckPacket(BuildData, FishingTime, True)
                SendData(BuildData.ToArray)
            End Using
            ' The local reset runs only after the packet was sent. The attack timer is stamped
            ' with the current tick, which restarts whatever attack timing reads it.
            FishingSpeed = 0
            FishingActive = False

            Player(MyIndex).IsFishing = False
            Player(MyIndex).timer.attacking = GetTickCount()
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Drag packet for an inventory slot. The slot bound passed to NotValid depends on InvType: 400
    ''' when True, 49 when False. Nothing is sent when NotValid rejects the slot.
    ''' </summary>
    Sub Send_DragItem(ByVal invSlot As UShort, ByVal target As Byte, ByVal trgType As Byte, ByVal InvType As Boolean)
        Try
            If Not NotValid(invSlot, If(InvType, 400, 49)) Then
                Using buffer = New ByteBuffer()

                    buffer.WriteLong(ClientPackets.DragItem)

                    buffer.WriteUShort(invSlot)
                    buffer.WriteBoolean(InvType)
                    buffer.WriteByte(target)
                    buffer.WriteByte(trgType)

                    SendData(buffer.ToArray())
                End Using
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    ' ////////////////////////////////////////////////
    ' /////////////// Sending Data ///////////////////
    ' ////////////////////////////////////////////////
    Sub SayMsg(ByVal Text As String)
        ' Send the message
        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CPlayerMsg)
                buffer.WriteString(Text)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a movement update at most once per 125 ticks. It returns False, without sending, while
    ''' a magic shield is active or while the throttle interval has not passed. Otherwise it returns
    ''' True.
    ''' </summary>
    Function TrySendPlayerMove(Optional forceMovement As Boolean = False) As Boolean
        ' An active magic shield blocks movement before the timer is checked, so the walking
        ' timestamp is left unchanged.
        If Player(MyIndex).MagicShield.status Then
            TrySendPlayerMove = False
            Return TrySendPlayerMove
        End If

        Try
            ' Throttle: with timer.walking at 10000, a call at tick 10100 fails (10100 < 10125)
            ' and clears the pending move, while a call at 10125 or later is sent.
            If GetTickCount() < Player(MyIndex).timer.walking + 125 Then
                Call ClearPlayerMove(MyIndex)
                TrySendPlayerMove = False
                Return TrySendPlayerMove
            End If
            ' Unless the caller forces it, the movement flag sent is the player's current Moving
            ' state.
            If Not forceMovement Then forceMovement = Player(MyIndex).Moving
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CPlayerMove)
                buffer.WriteByte(GetPlayer(MyIndex).dir)
                buffer.WriteBoolean(forceMovement)

                ' Position is sent as a Vector2 taken from the local player's Pos, so the server
                ' receives where the client believes the player stands.
                buffer.WriteVector2(New Vector2(Player(MyIndex).Pos.x,
                                               Player(MyIndex).Pos.y))

                ' Speed travels as text made by Str, which puts a leading space in front of
                ' non-negative numbers. The byte 125 after it is the same value as the throttle
                ' interval above.
                buffer.WriteString(Str(Player(MyIndex).movement.speed))
                buffer.WriteByte(125)

                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
        ' These updates run even if building the packet threw, because the catch only shows a
        ' message box. The idle animation restarts and the walking timestamp moves to now.
        Player(MyIndex).equipment.idle.Start()

        Player(MyIndex).timer.walking = GetTickCount()
        TrySendPlayerMove = True

    End Function


    ''' <summary>
    ''' Sends the local player's facing direction as one byte.
    ''' </summary>
    Sub Send_PlayerDir()
        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CPlayerDir)
                buffer.WriteByte(GetPlayer(MyIndex).dir)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Use-item packet for an inventory index. It is suppressed while a shop, trade, bank or
    ''' fishing session is open.
    ''' </summary>
    Sub SendUseItem(ByVal inventoryIndex As Byte)

        Try


            If InShop > 0 Or InTrade Or InBank Or FishingActive Then Exit Sub
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CUseItem)
                buffer.WriteByte(inventoryIndex)
                SendData(buffer.ToArray())
            End Using
            ' The local cooldown is set from the item id in that slot after the packet has gone
            ' out. Nothing blocks a repeat call here, so any cooldown check must happen before
            ' calling.
            MyPlayer.SetCooldown(PlayerInv(inventoryIndex).id)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Attack packet. It carries the player's Attacking byte and the selected target byte.
    ''' </summary>
    Sub Send_Attack(aSelected As Byte)

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CAttack)
                buffer.WriteByte(Player(MyIndex).Attacking)
                buffer.WriteByte(aSelected)
                ' The combo count byte is appended only when CompareClass(MyIndex, 1) is True. The
                ' packet therefore carries either two or three bytes after the id, depending on
                ' class.
                If CompareClass(MyIndex, 1) Then buffer.WriteByte(PlayerComboCount)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sends all 64 hotkey codes, indices 0 to 63, in order as Integers. The full set is sent every
    ''' time rather than only changed keys.
    ''' </summary>
    Sub Send_Hotkeys()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CHotkeys)
                For i = 0 To 63
                    buffer.WriteInteger(PlayerHotkeys(i).KeyCode)
                Next
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server for information about a player given by name.
    ''' </summary>
    Sub Send_PlayerInfoRequest(ByVal Name As String)
        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CPlayerInfoRequest)
                buffer.WriteString(Name)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Admin-style warp requests by player name. WarpMeTo and WarpToMe differ only in the packet
    ''' id.
    ''' </summary>
    Sub WarpMeTo(ByVal Name As String)
        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CWarpMeTo)
                buffer.WriteString(Name)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub WarpToMe(ByVal Name As String)
        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CWarpToMe)
                buffer.WriteString(Name)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Generic admin command: a task number byte, an Integer argument and a string argument. It is
    ''' skipped entirely when the local access level is 0.
    ''' </summary>
    Sub Send_AdminTask(ByVal TaskNum As Byte, ByVal Var1 As Integer, ByVal Var2 As String)


        Try
            If GetPlayerAccess(MyIndex) = 0 Then Exit Sub

            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.AdminTask)
                buffer.WriteByte(TaskNum)
                buffer.WriteInteger(Var1)
                buffer.WriteString(Var2)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Password change. The ClientInfoData header is followed by the username, the current password
    ''' and the new password, in that order.
    ''' </summary>
    Sub Send_ChangePassword(ByVal Username As String, ByVal PW As String, ByVal NPW As String)
        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.ChangePassword)
                ClientInfoData(BuildData)
                BuildData.WriteString(Username)
                BuildData.WriteString(PW)
                BuildData.WriteString(NPW)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Megaphone broadcast. The item in the cash-inventory slot must be of ItemType.Item and its
    ''' scriptnum must equal Megaphone.Type.
    ''' </summary>
    Sub Send_UseMegaphone()

        Try
            With PlayerCashInv(Megaphone.cashInvItem)
                If Not Item(.num).Type = ItemType.Item Or Not Item(.num).scriptnum = Megaphone.Type Then Exit Sub
                ' Only type 2 gets through, and only with an inventory slot from 1 to 49. Every
                ' other type returns without sending.
                Select Case Megaphone.Type
                    Case 2
                        If Megaphone.invItem = 0 Or Megaphone.invItem > 49 Then Exit Sub
                    Case Else
                        Exit Sub
                End Select
            End With


            ' Field order is type, message, inventory slot as a byte, then cash slot as a UShort.
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.UseMegaphone)
                BuildData.WriteByte(Megaphone.Type)
                BuildData.WriteString(Megaphone.Message)
                BuildData.WriteByte(Megaphone.invItem)
                BuildData.WriteUShort(Megaphone.cashInvItem)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' First packet after connecting, sent from ConnectCallback. It carries a zero byte followed by
    ''' the IsSteam flag.
    ''' </summary>
    Sub Send_ClientRevision()

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CClientRevision)
                BuildData.WriteByte(0)
                BuildData.WriteBoolean(IsSteam)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads the ServerMapData bytes to the server. Local movement is disabled before the send,
    ''' and something else must set CanMoveNow back to True.
    ''' </summary>
    Sub Send_MapData()

        Try
            CanMoveNow = False
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CMapData)
                BuildData.WriteBytes(ServerMapData)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Tells the server whether this client needs the map, as a single Boolean.
    ''' </summary>
    Sub Send_NeedMap(ByVal Bool As Boolean)
        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CNeedMap)
                BuildData.WriteBoolean(Bool)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Pick-up request. The flag asks for multi-item looting rather than a single item.
    ''' </summary>
    Sub Send_MapGetItem(ByVal isMultiLoot As Boolean)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CMapGetItem)
                BuildData.WriteBoolean(isMultiLoot)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Drops an amount from an inventory slot. The Long amount is written with WriteLong, the same
    ''' call that writes packet ids.
    ''' </summary>
    Sub Send_MapDropItem(ByVal invNum As Byte, ByVal Value As Long)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CMapDropItem)
                BuildData.WriteByte(invNum)
                BuildData.WriteLong(Value)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Packet with no payload beyond the id.
    ''' </summary>
    Sub SendMapRespawn()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CMapRespawn)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Report dialog. Reporting yourself shows text 128 in red and sends nothing.
    ''' </summary>
    Sub Send_ReportPlayer(ByVal Name As String)
        Dim reporte As String
        Try
            If Name = Player(MyIndex).GetName Then
                CreateLogMsg(GetText(128, Nothing), getColor.Red)
            Else
                ' In full screen, the resolution is switched before the input box opens: Small
                ' when Options.Resolution is above 0, otherwise Normal.
                If FullScreen Then Call ChangeGameResolution(IIf(Options.Resolution > 0,
                                      ScreenResolution.Small, ScreenResolution.Normal))
                reporte = InputBox(GetText(434, New String() {Name}), GetText(435, Nothing))

                ' InputBox returns an empty string on Cancel as well as on empty input. Both cases
                ' show text 436 and send nothing.
                If String.IsNullOrEmpty(reporte) Then
                    MsgBox(GetText(436, Nothing))
                Else
                    Using BuildData = New ByteBuffer()
                        BuildData.WriteLong(ClientPackets.ReportPlayer)
                        BuildData.WriteString(Name)
                        BuildData.WriteString(reporte)
                        SendData(BuildData.ToArray)
                    End Using
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendBanList()


        Try
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Enhancement request. Both slots must be 1 to 49, the source item must be of
    ''' ItemType.Enhancement, and the target item's Type must be 1 to 16. Otherwise nothing is sent.
    ''' </summary>
    Sub Send_Enhancement(inventoryIndex As Byte, targetSlot As Byte)

        Try
            If inventoryIndex = 0 Or inventoryIndex > 49 Then Exit Sub
            If targetSlot = 0 Or targetSlot > 49 Then Exit Sub
            If Not Item(GetPlayerInvItem(inventoryIndex).num).Type = ItemType.Enhancement Then Exit Sub
            If Item(GetPlayerInvItem(targetSlot).num).Type < 1 Or Item(GetPlayerInvItem(targetSlot).num).Type > 16 Then Exit Sub

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.Enhancement)
                CheckPacket(BuildData, inventoryIndex, True)
                CheckPacket(BuildData, targetSlot, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendBan()

        Try
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Editor save for an item. The id goes through CheckPacket and then ItemData appends the
    ''' record. The other Save senders below (NPC, shop, spell, resource, animation, card,
    ''' condition, puzzle) follow the same id-then-record layout.
    ''' </summary>
    Sub SendSaveItem(itemId As UShort)
        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveItem)
                CheckPacket(BuildData, itemId, True)
                ItemData(BuildData, itemId, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' NPC editor save. Errors are shown in a message box rather than only logged.
    ''' </summary>
    Sub SendSaveNpc(NpcNum As Integer)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveNpc)
                CheckPacket(BuildData, NpcNum, True)
                NpcData(BuildData, NpcNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Sub SendSaveShop(shopNum As Integer)
        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveShop)
                CheckPacket(BuildData, shopNum, True)
                ShopData(BuildData, shopNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendSaveSpell(spellNum As Integer)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveSpell)
                CheckPacket(BuildData, spellNum, True)
                SpellData(BuildData, spellNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Sub Send_SetAccess()


    End Sub

    ''' <summary>
    ''' Requests the online player list. It carries only the packet id.
    ''' </summary>
    Sub SendWhosOnline()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CWhosOnline)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Packet with no payload beyond the id.
    ''' </summary>
    Sub SendTryOpenUI()

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.TryOpenUI)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Search packet. The target type is a byte, the target index a UShort, and the position's x
    ''' and y are each written as UShort.
    ''' </summary>
    Sub Send_Search(ByVal tType As Byte, ByVal tTarget As UShort, ByVal tPos As Vector2)

        Try
            ' Prepare the packet
            Using buffer = New ByteBuffer()

                buffer.WriteLong(ClientPackets.CSearch)
                buffer.WriteByte(tType)
                buffer.WriteUShort(tTarget)
                buffer.WriteUShort(tPos.x)
                buffer.WriteUShort(tPos.y)

                SendData(buffer.ToArray())

            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Statistics request for a date range. Each date is rebuilt from year, month and day only, so
    ''' any time of day is dropped: a value at 18:45 is sent as midnight of the same day.
    ''' </summary>
    Sub Send_GetStats(ByVal fromDate As Date, ByVal toDate As Date)

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.GetStats)

                buffer.WriteDate(New DateTime(fromDate.Year, fromDate.Month, fromDate.Day))
                buffer.WriteDate(New DateTime(toDate.Year, toDate.Month, toDate.Day))

                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Player command with an optional emoji number and variable. A Nothing command sends nothing,
    ''' while an empty string is still sent.
    ''' </summary>
    Sub Send_PlayerCommand(ByVal Command As String, Optional emojiNum As UShort = 0, Optional Variable As String = Nothing)
        Try

            If IsNothing(Command) Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.PlayerCommand)
                BuildData.WriteString(Command)
                BuildData.WriteUShort(emojiNum)
                BuildData.WriteString(Variable)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Generic interface-button event. Note the write order: interface id as a UShort, button byte,
    ''' Integer value, UShort value, then the string. This differs from the parameter order, where
    ''' the string comes before the UShort.
    ''' </summary>
    Sub Send_Button(interfaceId As UIEnum, ByVal guiButton As Byte,
                    Optional btnIntValue As Integer = 0,
                    Optional btnStrValue As String = Nothing,
                    Optional btnUshValue As UShort = 0)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CButton)
                BuildData.WriteUShort(interfaceId)
                BuildData.WriteByte(guiButton)
                BuildData.WriteInteger(btnIntValue)
                BuildData.WriteUShort(btnUshValue)
                BuildData.WriteString(btnStrValue)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub Send_Spells()


    End Sub

    ''' <summary>
    ''' Spell cast. Slot, element, direction, map NPC number and projectile selection are each sent
    ''' as one byte, in that order.
    ''' </summary>
    Sub Send_CastSpell(ByVal sSlot As Byte, ByVal sSelElement As Byte, sDir As Byte, sMapNpcNum As Byte,
                       sSelProjectile As Byte)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CCastSpell)
                BuildData.WriteByte(sSlot)
                BuildData.WriteByte(sSelElement)
                BuildData.WriteByte(sDir)
                BuildData.WriteByte(sMapNpcNum)
                BuildData.WriteByte(sSelProjectile)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Capture request at a map tile. The position must lie within 0 to Map.MaxX and 0 to Map.MaxY,
    ''' and InvestigationInvSlot must pass NotValid against 49.
    ''' </summary>
    Sub Send_TakeCapture(Pos As Vector2)
        Dim npcNum As Integer

        Try
            If Pos.x < 0 Or Pos.x > Map.MaxX Then Exit Sub
            If Pos.y < 0 Or Pos.y > Map.MaxY Then Exit Sub

            If NotValid(InvestigationInvSlot, 49) Then Exit Sub

            ' Map NPC slots 1 to 50 are scanned for the first NPC standing on the tile. npcNum
            ' stays 0 when none matches or when MapNpc_HighIndex is 0, and 0 is what gets sent.
            If MapNpc_HighIndex > 0 Then
                For i = 1 To 50
                    If MapNpc(i).Pos.x = Pos.x And MapNpc(i).Pos.y = Pos.y Then
                        npcNum = MapNpc(i).Num
                        Exit For
                    End If
                Next
            End If

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.TakeCapture)
                BuildData.WriteVector2(Pos)
                BuildData.WriteInteger(npcNum)
                BuildData.WriteByte(InvestigationInvSlot)
                SendData(BuildData.ToArray)
            End Using

            ' The investigation mode flag is cleared once the capture packet has been sent.
            questInvestigation = False
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Slot swap. CanSwapSlots decides first, and the packet then carries the old slot, the new
    ''' slot and the type byte last.
    ''' </summary>
    Sub SendSwapSlots(Type As Byte, oldSlot As UShort, newSlot As UShort)

        Try
            If Not CanSwapSlots(Type, oldSlot, newSlot) Then Exit Sub
            ' Prepare the packet
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.SwapSlots)
                buffer.WriteUShort(oldSlot)
                buffer.WriteUShort(newSlot)
                buffer.WriteByte(Type)
                SendData(buffer.ToArray())
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendSaveResource(ResourceNum As Integer)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveResource)
                CheckPacket(BuildData, ResourceNum, True)
                ResourceData(BuildData, ResourceNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Ping probe. PingStart is stamped and PingEnd cleared before sending, so a later reply can be
    ''' timed from this send. CanGetPing is lowered once the probe is out.
    ''' </summary>
    Sub SendPing()

        Try
            PingStart = GetTickCount()
            PingEnd = 0
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CCheckPing)
                SendData(buffer.ToArray())
            End Using
            CanGetPing = False
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Unequip request. The cash flag is written before the equipment slot byte.
    ''' </summary>
    Sub SendUnequip(ByVal equipSlot As Byte, Optional Cash As Boolean = False)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CUnequip)
                BuildData.WriteBoolean(Cash)
                BuildData.WriteByte(equipSlot)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Spawns an item. The Long item and amount parameters are written as Integer fields.
    ''' </summary>
    Sub SendSpawnItem(ByVal tmpItem As Long, ByVal tmpAmount As Long)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSpawnItem)
                BuildData.WriteInteger(tmpItem)
                BuildData.WriteInteger(tmpAmount)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Spends points. In character mode, points go on a stat; in profession mode, one upgrade level
    ''' goes on the selected profession. The packet gains a trailing profession byte only in
    ''' profession mode.
    ''' </summary>
    Sub Send_TrainStat(statType As Byte, value As Integer, Optional isCharacter As Boolean = True)

        Try
            If isCharacter Then
                ' The incoming number is mapped through GetStatType before validation against 7.
                ' The amount must be between 1 and the player's current stat points, and tutorial
                ' step 9 is cleared on a valid spend.
                statType = GetStatType(statType)
                If NotValid(statType, 7) Then Exit Sub
                If value = 0 Or value > Player(MyIndex).GetStatPoints Then Exit Sub
                If tutorialIndex = 9 Then Call ClearTutorial()
            Else
                ' A profession upgrade index above 9 is rejected. The upgrade must have a nonzero
                ' MaxLevel, and the next level must not exceed it: with level 4 of max 5 the
                ' request is sent, with level 5 it is not.
                If statType > 9 Then Exit Sub
                If Profession(SelectedProfession).Upgrade(statType).MaxLevel = 0 Or
                    PlayerProfession(SelectedProfession).upgrade(statType) + 1 >
                    Profession(SelectedProfession).Upgrade(statType).MaxLevel Then Exit Sub
            End If

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CTrainStat)
                BuildData.WriteByte(statType)
                BuildData.WriteBoolean(isCharacter)
                BuildData.WriteInteger(value)
                If Not isCharacter Then BuildData.WriteByte(SelectedProfession)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendSaveAnimation(animationNum As Integer)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveAnimation)
                CheckPacket(BuildData, animationNum, True)
                AnimationData(BuildData, animationNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Level-up request with no payload beyond the id.
    ''' </summary>
    Public Sub SendRequestLevelUp()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CRequestLevelUp)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Player store edit. When pstAction is True, the inventory slot, quantity and price follow.
    ''' When False, only the store slot and the flag are sent. Omitted optional values default to 0.
    ''' </summary>
    Sub Send_SetPlayerStoreItem(pstSlot As Byte, pstAction As Boolean, Optional invSlot As Byte = Nothing,
                                Optional pstValue As UShort = Nothing, Optional pstPrice As UInteger = Nothing)

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CSetPlayerStoreItem)
                buffer.WriteByte(pstSlot)
                buffer.WriteBoolean(pstAction)

                If pstAction Then
                    buffer.WriteByte(invSlot)
                    buffer.WriteUShort(pstValue)
                    buffer.WriteUInteger(pstPrice)
                End If

                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is sent unless a shop or a forge is currently open. The two flags say which of them
    ''' to close.
    ''' </summary>
    Sub Send_CloseShop(shopBool As Boolean, forgeBool As Boolean)

        Try
            If InShop = 0 And InForge = 0 Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CloseShop)
                BuildData.WriteBoolean(shopBool)
                BuildData.WriteBoolean(forgeBool)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Purchase packet. It carries the cash flag, the shop slot, the quantity and a free inventory
    ''' slot, which the caller must supply.
    ''' </summary>
    Sub Send_BuyItem(isCash As Boolean, ByVal shopSlot As UShort, Quantity As Integer, freeSlot As UShort)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CBuyItem)
                BuildData.WriteBoolean(isCash)
                BuildData.WriteUShort(shopSlot)
                BuildData.WriteInteger(Quantity)
                BuildData.WriteUShort(freeSlot)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sell request. The open shop number must pass NotValid against Byte.MaxValue, the slot
    ''' against 49, and the item number against 2000. Item 1 can never be sold.
    ''' </summary>
    Sub Send_SellItem(ByVal sellInvSlot As Byte, ByVal sellAmount As UInteger)
        Dim num As UShort
        Dim Value As UInteger

        Try
            If NotValid(InShop, Byte.MaxValue) Then Exit Sub
            If NotValid(sellInvSlot, 49) Then Exit Sub

            num = GetInvItemNum(sellInvSlot)
            Value = GetInvItemValue(sellInvSlot)

            If NotValid(num, 2000) Or num = 1 Then Exit Sub
            ' Only stackable items check the amount: it must be between 1 and the stack size, so
            ' selling 25 from a stack of 20 sends nothing. Non-stackable items send whatever
            ' amount was given.
            If Item(num).Stackable Then
                If sellAmount = 0 Or sellAmount > Value Then
                    Exit Sub
                End If

            End If
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSellItem)
                BuildData.WriteByte(sellInvSlot)
                BuildData.WriteUInteger(sellAmount)

                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Bank slot reorder. The guard sits outside the Try and needs the bank to be open. Both
    ''' Integer slots are written as single bytes.
    ''' </summary>
    Sub ChangeBankSlots(ByVal OldSlot As Integer, ByVal NewSlot As Integer)
        If Not InBank Then Exit Sub

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CChangeBankSlots)
                BuildData.WriteByte(OldSlot)
                BuildData.WriteByte(NewSlot)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Deposit. The slot is written as a byte, the amount with WriteLong, and the cash flag last.
    ''' </summary>
    Sub Send_DepositItem(ByVal invslot As Integer, ByVal Amount As Integer, Optional isCash As Boolean = False)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CDepositItem)
                BuildData.WriteByte(invslot)
                BuildData.WriteLong(Amount)
                BuildData.WriteBoolean(isCash)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Withdraw. A stackable item needs a nonzero amount. The bank slot is written as a UShort,
    ''' while deposit and reorder use a byte.
    ''' </summary>
    Sub WithdrawItem(ByVal bankslot As Integer, ByVal Amount As Integer)

        Try
            If Not InBank Then Exit Sub
            If Item(PlayerBank.Item(bankslot).num).Stackable Then
                If Amount = 0 Then Exit Sub
            End If
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CWithdrawItem)
                buffer.WriteUShort(bankslot)
                buffer.WriteLong(Amount)
                SendData(buffer.ToArray())
            End Using
            ' The selection is cleared if the local bank slot already reads 0. This check runs
            ' right after sending, against the client's current copy of the bank.
            If GetBankItemValue(bankslot) = 0 Then SelectedBankSlot = 0
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The currency prompt is closed before the close-bank packet goes out.
    ''' </summary>
    Sub Send_CloseBank()

        Try
            UI_Currency.Close()

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CCloseBank)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Admin warp. Coordinates are written as single bytes, and NotAdmin must return False.
    ''' </summary>
    Sub AdminWarp(ByVal X As Integer, ByVal Y As Integer)

        Try
            If NotAdmin() Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CAdminWarp)
                BuildData.WriteByte(X)
                BuildData.WriteByte(Y)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Trade invitation. The checks run in order: isInBounds(-1, -1), not already trading,
    ''' dialogueIndex not 1, target not yourself, both players alive, and the map's moral setting
    ''' allows trade. Each failing check after the first three shows its own red message.
    ''' </summary>
    Sub SendTradeRequest(ByVal playerTargetIndex As UShort)
        Try

            If Not isInBounds(-1, -1) Then Exit Sub
            If InTrade Then Exit Sub
            If dialogueIndex = 1 Then Exit Sub
            If playerTargetIndex = MyIndex Then
                CheckLogMsg(GetText(128, Nothing), getColor.Red)
                Exit Sub
            End If
            If Not Player(playerTargetIndex).IsAlive Or Not Player(MyIndex).IsAlive Then
                CheckLogMsg(GetText(685, Nothing), getColor.Red)
                Exit Sub
            End If
            If Not Moral(Map.Moral).bool(_MapMoralBool.trade) Then
                CheckLogMsg(GetText(730, Nothing), getColor.Red)
                Exit Sub
            End If
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CTradeRequest)
                buffer.WriteUShort(playerTargetIndex)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Accepting twice is blocked locally: once MyTradeStatus is set, text 394 is shown instead of
    ''' sending.
    ''' </summary>
    Sub AcceptTrade()

        Try
            If MyTradeStatus Then
                CheckLogMsg(GetText(394, Nothing), getColor.Red)
            Else
                Using buffer = New ByteBuffer()
                    buffer.WriteLong(ClientPackets.CAcceptTrade)
                    SendData(buffer.ToArray())
                End Using
            End If
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Sub DeclineTrade()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CDeclineTrade)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Offers inventory items in an open trade. The slot range check is skipped for skull offers,
    ''' but CanShareItem still reads PlayerInv at that slot. No offer is sent after this side has
    ''' accepted.
    ''' </summary>
    Sub TradeItem(ByVal invSlot As Byte, ByVal Amount As Long, Optional IsSkull As Boolean = False)

        Try
            If Not InTrade Then Exit Sub
            If Not IsSkull And NotValid(invSlot, 49) Then Exit Sub
            If MyTradeStatus Then Exit Sub
            If Not CanShareItem(UIEnum.TRADE, PlayerInv(invSlot).id, Amount) Then Exit Sub

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CTradeItem)
                BuildData.WriteByte(invSlot)
                BuildData.WriteLong(Amount)
                BuildData.WriteBoolean(IsSkull)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Sub UntradeItem()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CUntradeItem)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the highlighted character. AtenuarType and MontoAtenuar are reset before the
    ''' request, as in Send_LoginBack. The request carries the slot, the language and the IsSteam
    ''' flag.
    ''' </summary>
    Sub SendRequestUseChar()
        Try
            AtenuarType = 1
            MontoAtenuar = 0

            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CRequestUseChar)
                buffer.WriteByte(SelectedChar)
                buffer.WriteString(Options.Lang)
                buffer.WriteBoolean(IsSteam)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Sub SendRequestNewChar()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CRequestNewChar)
                buffer.WriteByte(SelectedChar)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Sub SendRequestDelChar()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CRequestDelChar)
                buffer.WriteByte(SelectedChar)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sent only while the magic shield is active. CDefensa with False asks to drop it.
    ''' </summary>
    Sub Send_StopMagicShield()

        Try
            If Not Player(MyIndex).MagicShield.status Then Exit Sub
            Try
                Using buffer = New ByteBuffer()
                    buffer.WriteLong(ClientPackets.CDefensa)
                    buffer.WriteBoolean(False)
                    SendData(buffer.ToArray())
                End Using
            Catch ex As Exception
                MsgBox(GetExceptionInfo(ex, "", False).ToString)
            End Try
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Spell slot swap. The cooldown check runs after the id is written, so a slot still cooling
    ''' down leaves through the Using block and the partly built buffer is disposed unsent.
    ''' </summary>
    Sub SendChangeSpellSlots(ByVal OldSlot As Long, ByVal NewSlot As Long)

        Try

            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CSwapSpellSlots)
                If SpellCD(OldSlot).CDTimer > 0 Then Exit Sub
                buffer.WriteByte(OldSlot)
                buffer.WriteByte(NewSlot)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Hotbar update. The index is a signed byte, so negative values can be sent. The slot type
    ''' enum travels as one byte.
    ''' </summary>
    Sub SendHotbarChange(ByVal hotbarIndex As SByte, Optional ByVal hotbarType As PlayerLocal.CharHotbar.Hotbar.HotbarSlotType = PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.none,
                         Optional ByVal hotbarSlot As UShort = 0)

        Try
            Using buffer = New ByteBuffer()

                buffer.WriteLong(ClientPackets.CHotbarChange)
                buffer.WriteSByte(hotbarIndex)
                buffer.WriteByte(CType(hotbarType, Byte))
                buffer.WriteUShort(hotbarSlot)

                SendData(buffer.ToArray())

            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendHotbarUse()

        Try
            Using buffer = New ByteBuffer()

                buffer.WriteLong(ClientPackets.CHotBarUse)

                SendData(buffer.ToArray())

            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Quest editor save. The quest number is written with WriteInteger rather than CheckPacket,
    ''' then QuestData appends the record.
    ''' </summary>
    Sub Send_SaveQuest(QuestNum As Integer)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveQuest)
                BuildData.WriteInteger(QuestNum)
                QuestData(BuildData, QuestNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Sub Send_Selected(ByVal Value As Byte)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSelected)
                BuildData.WriteByte(Value)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Private message. Empty name or text, or a name that IsPlayerBlocked reports, sends nothing.
    ''' The text goes through Conv_Uni but is not trimmed.
    ''' </summary>
    Sub Send_Whisper(ByVal Name As String, ByVal Text As String)

        Try
            If String.IsNullOrEmpty(Name) Or String.IsNullOrEmpty(Text) Then Exit Sub
            If IsPlayerBlocked(Name, True) Then Exit Sub

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CWhisper)
                BuildData.WriteString(Name)
                BuildData.WriteString(Conv_Uni(Text))
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Party invitation. The map's moral setting must allow parties. When the local player leads,
    ''' at least one of the four member slots must be free.
    ''' </summary>
    Sub SendPartyRequest(Optional ByVal Index As UShort = Nothing)

        Try
            If Not Moral(Map.Moral).bool(_MapMoralBool.Party) Then
                CheckLogMsg(GetText(646, Nothing), getColor.Red)
                Exit Sub
            End If

            If Party.Leader = MyIndex Then
                ' The scan stops at the first empty member slot. If slots 1 to 3 are filled and 4
                ' is empty, the loop exits at 4 and the request goes out. If all four are filled,
                ' text 114 is shown instead.
                For i As Long = 1 To 4
                    If Party.Member(i).index = Nothing Then
                        Exit For
                    ElseIf i = 4 Then
                        CheckLogMsg(GetText(114, Nothing), getColor.Red)
                        Exit Sub
                    End If
                Next
            End If

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CPartyRequest)
                ' The target index defaults to 0 when omitted.
                CheckPacket(BuildData, Index, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Answer to an invitation: the invitation type byte and whether it was accepted.
    ''' </summary>
    Sub SendReplyPlayerInvitation(ByVal Type As Byte, ByVal Action As Boolean)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.ReplyPlayerInvitation)
                BuildData.WriteByte(Type)
                BuildData.WriteBoolean(Action)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendDeclineParty()

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CDeclineParty)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub Send_GameResult(value As Byte)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CGameResult)
                BuildData.WriteByte(value)
                SendData(BuildData.ToArray)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Projectile editor save. The number must pass NotValid against 100. The fields are sent in a
    ''' fixed order ending with the five Int values, indices 0 to 4.
    ''' </summary>
    Sub SendSaveProjectil(ProjectilNum As Integer)

        Try
            If NotValid(ProjectilNum, 100) Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveProjectil)
                BuildData.WriteInteger(ProjectilNum)
                BuildData.WriteString(Projectil(ProjectilNum).Name)
                BuildData.WriteInteger(Projectil(ProjectilNum).Damage)
                BuildData.WriteInteger(Projectil(ProjectilNum).Pic)
                BuildData.WriteInteger(Projectil(ProjectilNum).Range)
                BuildData.WriteInteger(Projectil(ProjectilNum).Speed)
                BuildData.WriteInteger(Projectil(ProjectilNum).Animation)
                BuildData.WriteBoolean(Projectil(ProjectilNum).Light)
                For i = 0 To 4
                    BuildData.WriteInteger(Projectil(ProjectilNum).Int(i))
                Next

                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Projectile attack. It reads the global Selected value for the target, then the direction and
    ''' the spell slot.
    ''' </summary>
    Sub Send_ProjectilAttack(dir As Byte, spellSlot As Byte)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CProjectilAttack)
                BuildData.WriteByte(Selected)
                BuildData.WriteByte(dir)
                BuildData.WriteByte(spellSlot)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub Send_SaveMoral(moralNum As Integer)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveMoral)
                BuildData.WriteInteger(moralNum)
                MoralData(BuildData, moralNum, True)
                SendData(BuildData.ToArray)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Editor open request, admins only. The number must not exceed the highest EditorEnum value
    ''' reported by GetEnumMax.
    ''' </summary>
    Sub SendRequestEditor(ByVal editorNum As UShort)

        Try
            If NotAdmin() Then Exit Sub
            If editorNum < 0 Or editorNum > GetEnumMax(Of EditorEnum)() Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CRequestEditor)
                BuildData.WriteUShort(editorNum)
                SendData(BuildData.ToArray)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Card editor save, bounded by NotValid against Byte.MaxValue.
    ''' </summary>
    Sub SendSaveCard(cardNum As Integer)

        Try
            If NotValid(cardNum, Byte.MaxValue) Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveCard)
                CheckPacket(BuildData, cardNum, True)
                CardData(BuildData, cardNum, True)
                SendData(BuildData.ToArray)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server for a category of data identified by a UShort.
    ''' </summary>
    Sub SendRequestData(requestDataType As UShort)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CRequestData)
                BuildData.WriteUShort(requestDataType)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Crafting editor save. It is skipped when the recipe number fails NotValid against
    ''' Byte.MaxValue or the recipe has no name.
    ''' </summary>
    Sub Send_SaveCrafting(craftingNum As Integer)

        Try
            If NotValid(craftingNum, Byte.MaxValue) Then Exit Sub
            If String.IsNullOrEmpty(Crafting(craftingNum).Name) Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveCrafting)
                BuildData.WriteInteger(craftingNum)
                CraftingData(BuildData, craftingNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Crafting request. The player must already have the recipe and meet the reward item's
    ''' LevelReq, otherwise a red level message is shown. Tutorial step 5 is cleared before sending.
    ''' </summary>
    Sub Send_Crafting(crfNum As UShort, crfValue As UShort)

        Try
            If NotValid(crfNum, Byte.MaxValue) Then Exit Sub
            If Not GetPlayerCrafting(crfNum) > 0 Then Exit Sub

            If Player(MyIndex).GetLevel < Item(Crafting(crfNum).Reward).LevelReq Then
                CreateLogMsg($"Require Lv.{Item(Crafting(crfNum).Reward).LevelReq} to craft.", getColor.Red)
                Exit Sub
            End If
            If tutorialIndex = 5 Then Call ClearTutorial()
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSendCrafting)
                BuildData.WriteUShort(crfNum)
                BuildData.WriteUShort(crfValue)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub Send_QuestTake()

    End Sub

    ''' <summary>
    ''' Respawn choice, sent only while dead. A running respawn countdown blocks it with text 442.
    ''' Outside demo mode, the map's moral setting must allow respawning.
    ''' </summary>
    Sub SendDeathType(index As Byte)

        Try
            If Player(MyIndex).IsAlive Then Exit Sub
            If TimeToRespawn > 0 Then
                CheckLogMsg(GetText(442, New String() {CStr(TimeToRespawn)}), getColor.Red)
                Exit Sub
            End If
            If Not ServerOption.Demo Then
                If Not Moral(Map.Moral).bool(_MapMoralBool.canRespawn) Then
                    CheckLogMsg(GetText(139, Nothing), getColor.Red)
                    Exit Sub
                End If
            End If
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CDeathType)
                BuildData.WriteByte(index)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub Send_Title()

    End Sub

    ''' <summary>
    ''' Dig action. Alongside the mode and direction, it sends the current drillDepth and the spell
    ''' slot held in PlayerMole.
    ''' </summary>
    Sub Send_Dig(ByVal digMode As Byte, ByVal digDir As Byte)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CDig)
                BuildData.WriteByte(digMode)
                BuildData.WriteByte(digDir)
                BuildData.WriteByte(drillDepth)
                BuildData.WriteByte(PlayerMole.splSlot)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' PvP request. Only type 1 is blocked locally: while this player is a rival, already has a
    ''' rival, or canPVP is False. Other types always pass. There is no Try here, so errors before
    ''' SendData reach the caller.
    ''' </summary>
    Sub SendPVP(ByVal Victim As Long, ByVal type As Long)
        If ImRival And type = 1 Then Exit Sub

        If playerRival > 0 And type = 1 Then Exit Sub

        If Not canPVP And type = 1 Then Exit Sub

        Using buffer = New ByteBuffer()
            buffer.WriteLong(ClientPackets.CCreatePVP)
            buffer.WriteLong(Victim)
            buffer.WriteLong(type)
            SendData(buffer.ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Map topology save, skipped when the entry has no name. Ten entries, indices 1 to 10, follow
    ''' the name and depth, each as item, value and luck.
    ''' </summary>
    Sub SendSaveMapTopo(ByVal Num As Integer)

        Try
            If String.IsNullOrEmpty(MapTopo(Num).Name) Then Exit Sub
            Dim i As Integer
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CSaveMapTopo)
                buffer.WriteUShort(Num)

                buffer.WriteString(MapTopo(Num).Name)
                buffer.WriteLong(MapTopo(Num).Depth)

                For i = 1 To 10
                    buffer.WriteUShort(MapTopo(Num).Item(i))
                    buffer.WriteLong(MapTopo(Num).ItemVal(i))
                    buffer.WriteUShort(MapTopo(Num).Luck(i))
                Next

                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reports a Steam purchase result. It includes the order, the result and the current user's
    ''' Steam ID from Steamworks, with a flag for a failed transaction.
    ''' </summary>
    Sub Send_SteamTransaction(orderID As Integer, orderResult As Integer, Optional failedTransaction As Boolean = False)

        Try
            Using buffer = New ByteBuffer()

                buffer.WriteLong(ClientPackets.CSendSteamTransaction)
                buffer.WriteInteger(orderID)
                buffer.WriteInteger(orderResult)
                buffer.WriteLong(Steamworks.SteamUser.GetSteamID().m_SteamID)
                buffer.WriteBoolean(failedTransaction)
                SendData(buffer.ToArray())

            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Condition editor save. The number must be 1 to 500 and the condition must have a name.
    ''' </summary>
    Sub SendSaveCondition(ByVal CondNum As Integer)
        Dim i As Integer

        Try
            If CondNum = 0 Or CondNum > 500 Then Exit Sub
            If Condition(CondNum).Name = "" Then Exit Sub

            For i = 1 To 150
                If Condition(CondNum).Line(i).Void = 0 Then
                    Condition(CondNum).MaxLines = i - 1
                    Exit For
                End If
            Next

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSaveCondition)
                CheckPacket(BuildData, CondNum, True)
                ConditionData(BuildData, CondNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the picked dialogue choice. Both a choice and a maximum must be nonzero. Movement is
    ''' re-enabled and ChoiceSelected raised before sending.
    ''' </summary>
    Sub Send_Choice()

        Try
            If Choice.myChoice = 0 Or Choice.Max = 0 Then Exit Sub
            CanMoveNow = True
            ChoiceSelected = True
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CSendChoice)
                buffer.WriteBoolean(Choice.isCondition)
                buffer.WriteByte(Choice.myChoice)
                ' The textCode string is present only for condition choices, so the packet layout
                ' depends on Choice.isCondition. ConditionLine.x is sent as a UShort and y as a
                ' byte.
                If Choice.isCondition Then
                    buffer.WriteString(textCode)
                End If
                buffer.WriteByte(Choice.DialogType)
                buffer.WriteUShort(Choice.ConditionLine.x)
                buffer.WriteByte(Choice.ConditionLine.y)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Interaction at the cursor tile, limited to one per 1000 ticks. With Interaction at 5000, a
    ''' call at 6000 is blocked (6000 is not below 6000) and a call at 6001 is sent.
    ''' </summary>
    Sub SendInteraction(ByVal isClick As Boolean)

        Try
            If Not IsValidMapPoint(CurX, CurY) Then Exit Sub

            If Not Player(MyIndex).Interaction + 1000 < GetTickCount() Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSendInteraction)
                BuildData.WriteBoolean(isClick)
                BuildData.WriteByte(CurX)
                BuildData.WriteByte(CurY)
                SendData(BuildData.ToArray)
            End Using
            ' The timestamp is updated only after a packet was actually sent, so rejected calls do
            ' not extend the wait.
            Player(MyIndex).Interaction = GetTickCount()
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Admin info request, sent only for developer accounts.
    ''' </summary>
    Public Sub SendGetAdminInfo(Info As Byte)
        Try

            If Not Player(MyIndex).IsDeveloper Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CGetAdminInfo)
                BuildData.WriteByte(Info)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendBreakPoint(Line As UShort)

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CBreakPoint)
                buffer.WriteUShort(Line)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sends all 100 condition variables, indices 1 to 100, as strings in order.
    ''' </summary>
    Sub Send_SaveConditionVar()


        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CSaveConditionVar)
                For i = 1 To 100
                    buffer.WriteString(ConditionVars(i))
                Next
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendSavePuzzle(puzzleNum As Integer)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CSavePuzzle)
                CheckPacket(BuildData, puzzleNum, True)
                PuzzleData(BuildData, puzzleNum, True)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the combo setup only when it changed. If the three cached entries all match
    ''' PlayerCombo, the loop leaves at index 3 without sending. The first difference stops the
    ''' comparison and the whole cache is sent.
    ''' </summary>
    Sub Send_SaveCombo()

        Try
            For i = 1 To 3
                If ComboCache(i).num <> PlayerCombo(i).num Then
                    Exit For
                ElseIf i = 3 Then
                    Exit Sub
                End If
            Next

            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.CSaveCombo)

                For i = 1 To 3
                    buffer.WriteUShort(ComboCache(i).num)
                Next

                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns from character selection to login. It is ignored while in game and resets the same
    ''' two fields as SendRequestUseChar.
    ''' </summary>
    Public Sub Send_LoginBack()

        Try
            If InGame Then Exit Sub
            AtenuarType = 1
            MontoAtenuar = 0
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.LoginBack)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Map warp request, suppressed when ServerOption.Clone is set.
    ''' </summary>
    Sub SendWarpMap(ByVal MapIndex As Integer)

        Try
            If ServerOption.Clone Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.SendWarpMap)
                BuildData.WriteInteger(MapIndex)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub Send_LogOut()

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.LogOut)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub SendUseCashItem(invNum As UShort)
        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.UseCashItem)
                buffer.WriteUShort(invNum)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Player info request at a cursor position. The cursor coordinates are sent as single bytes.
    ''' </summary>
    Sub Send_GetPlayerInfo(Index As UShort, Cur As Vector2)

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.GetPlayerInfo)
                buffer.WriteUShort(Index)
                buffer.WriteByte(Cur.x)
                buffer.WriteByte(Cur.y)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Honor update for a player. It proceeds only while the cooldown.inventory.consumable flag is
    ''' True and the player is level 15 or higher.
    ''' </summary>
    Sub Send_UpdatePlayerHonor(ByVal playerTargetIndex As UShort, ByVal Action As Boolean, Optional Name As String = Nothing)

        Try
            If Not MyPlayer.cooldown.inventory.consumable Then Exit Sub

            If Player(MyIndex).GetLevel < 15 Then
                CheckLogMsg(GetText(130, New String() {"15"}), getColor.Yellow)
                Exit Sub
            End If

            ' A given name takes priority: if FindPlayer finds it, its index replaces the passed
            ' one. An unknown name keeps the original index.
            If Not String.IsNullOrEmpty(Name) Then
                If FindPlayer(Name) > 0 Then playerTargetIndex = FindPlayer(Name)
            End If

            ' A nonzero target must be a valid player index other than yourself. Index 0 skips
            ' this check and goes out with the name alone.
            If playerTargetIndex > 0 Then
                If NotValid(playerTargetIndex, MAX_PLAYERS) Or
                    playerTargetIndex = MyIndex Then
                    CheckLogMsg(GetText(128, Nothing), getColor.Red)
                    Exit Sub
                End If
            End If

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.UpdatePlayerHonor)
                BuildData.WriteString(Name)
                BuildData.WriteUShort(playerTargetIndex)
                SendData(BuildData.ToArray)
            End Using
            MyPlayer.cooldown.inventory.consumable = True
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Buddy list action. Action 1 carries a name string. Actions 0, 2 and 3 carry Value converted
    ''' to a byte, so "3" becomes 3 and a non-numeric string throws into the catch. Any other action
    ''' leaves without sending.
    ''' </summary>
    Sub SendUIBuddies(ByVal Value As String, ByVal Action As Byte)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.UIBuddies)
                BuildData.WriteByte(Action)
                Select Case Action
                    Case 1
                        BuildData.WriteString(Value) ' Name
                    Case 0, 2, 3
                        BuildData.WriteByte(Value) ' Involved
                    Case Else
                        Exit Sub
                End Select
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Drops skulls. The amount must be 1 to 5000 and no more than the player holds. No bank or
    ''' shop may be open and the player must be alive. These checks run outside the Try, so a
    ''' failure there reaches the caller.
    ''' </summary>
    Sub SendDropCalaveras(ByVal Type As MySkulls, ByVal Amount As Integer)

        If Amount > 5000 Then Exit Sub
        If InBank Or InShop Then Exit Sub

        If Not Player(MyIndex).IsAlive Then Exit Sub
        If Amount < 1 OrElse Amount > PlayerCalaveras(Type) Then Exit Sub
        If Type > 2 Then Exit Sub

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.DropCalaveras)
                BuildData.WriteByte(Type)
                BuildData.WriteLong(Amount)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Coupon redemption. It runs only with cash shop popup type 1, window 56 visible and a
    ''' non-empty code.
    ''' </summary>
    Sub Send_Coupon(code As String)
        Try
            If CashShopPopUpType <> 1 Then Exit Sub
            If Not GUIWindow(56).Visible Then Exit Sub
            If String.IsNullOrEmpty(code) Then Exit Sub
            ' A code whose length is not 16 or 17, or that CheckSpecialChar flags, is not sent.
            ' The popup state becomes 2 and WaitingCoupon is raised instead.
            If code.Length < 16 Or code.Length > 17 Or
                CheckSpecialChar(code) Then
                UI_Coupon = 2
                WaitingCoupon = True
                Exit Sub
            End If

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.Coupon)
                ' The code is sent in upper case along with the WaitingCoupon value from before
                ' this call. The flag is raised once the packet is out.
                BuildData.WriteString(UCase(code))
                BuildData.WriteBoolean(WaitingCoupon)
                SendData(BuildData.ToArray)
            End Using
            WaitingCoupon = True
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens (True) or closes (False) the cash shop. Opening is refused while dead or while already
    ''' inside. Both directions are refused while a shop or the bank is open.
    ''' </summary>
    Public Sub SendCashShopUI(Action As Boolean)
        Dim names As New String("")
        Try
            If Action And Not Player(MyIndex).IsAlive Then
                CreateLogMsg("Cannot enter while you are a Ghost", getColor.Red)
                Exit Sub
            End If

            If InShop > 0 Or InBank Then Exit Sub

            If InCashShop And Action Then Exit Sub

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.UICashShop)
                BuildData.WriteBoolean(Action)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds or removes an achievement from favourites, depending on Action.
    ''' </summary>
    Sub Send_FavAwards(ByVal Action As Boolean, achvnum As UShort)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.FavAwards)
                BuildData.WriteBoolean(Action)
                BuildData.WriteUShort(achvnum)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Minigame selection. After sending, the minigames interface is updated locally through
    ''' GUIAction.
    ''' </summary>
    Sub Send_SelectMinigames(ByVal selectedMinigames As Byte, ByVal selectedMenu As Byte)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.SelectMinigames)
                BuildData.WriteByte(selectedMinigames)
                BuildData.WriteByte(selectedMenu)
                SendData(BuildData.ToArray)
            End Using
            GUIAction(UIEnum.Minigames, True, False)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Demo value report. Omitted values are sent as 0.
    ''' </summary>
    Sub SendDemoValue(ByVal ValType As Byte, Optional ValOne As Integer = Nothing, Optional ValTwo As Integer = Nothing)

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteLong(ClientPackets.DemoValue)
                buffer.WriteByte(ValType)
                buffer.WriteInteger(ValOne)
                buffer.WriteInteger(ValTwo)
                SendData(buffer.ToArray())
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Forge step. The open forge must pass NotValid against 350. ForgeTimer is sent as a byte and
    ''' then reset together with ForgeActive.
    ''' </summary>
    Sub Send_ForgeAction()
        Try
            If NotValid(InForge, 350) Then Exit Sub
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.ForgeAction)
                BuildData.WriteByte(ForgeTimer)
                SendData(BuildData.ToArray)
            End Using
            ForgeTimer = 0
            ForgeActive = False
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel request. Type only decides whether to send: type 0 requires an active mount, and
    ''' other types pass. The packet itself carries only the id.
    ''' </summary>
    Sub Send_Cancel(ByVal Type As Byte)


        Try
            Select Case Type
                Case 0 'Mount
                    If Player(MyIndex).Temp.Mount = False Then Exit Sub
                Case 1 'Transformation

            End Select

            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CancelAction)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Password reset and username recovery by email. Both send the ClientInfoData header before
    ''' the address.
    ''' </summary>
    Sub Send_ResetPassword(ByVal Email As String)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CResetPassword)
                ClientInfoData(BuildData)
                BuildData.WriteString(Email)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub Send_GetUsername(ByVal Email As String)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CGetUsername)
                ClientInfoData(BuildData)
                BuildData.WriteString(Email)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the chosen friend's name with the selected inventory slot, the slot written as a
    ''' UShort.
    ''' </summary>
    Sub Send_FriendSelectionFromPrompt([friend] As PlayerLocal.CharFriends.CharFriendsCharacter, selectedInvSlot As Byte)

        Try
            Using BuildData = New ByteBuffer()
                BuildData.WriteLong(ClientPackets.CFriendSelectionFromPrompt)
                BuildData.WriteString([friend].name)
                BuildData.WriteUShort(selectedInvSlot)
                SendData(BuildData.ToArray)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
End Module

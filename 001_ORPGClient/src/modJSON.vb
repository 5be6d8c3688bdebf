' Reads and writes the client's JSON data with Newtonsoft.Json: generic helpers turn text or files
' into objects and back, and the other routines manage two option files under "data files" and
' parse two kinds of server response. The quest log routines work as a pair. Loading finds or
' claims a player slot for the selected character and copies its quest ids into QuestLog. When the
' file is missing or unreadable, loading calls the save routine in reset mode to write an empty
' record. The interface routines keep Pos at 84 entries on both load and save.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module modJSON

    ''' <summary>
    ''' Declared without a return type, so it returns Object and callers must cast the result to T
    ''' themselves.
    ''' </summary>
    Public Function JSONToStruct(Of T)(Text As String)
        Return JsonConvert.DeserializeObject(Text, GetType(T), New JsonSerializerSettings)
    End Function

    Public Function StructToJSON(Value As Object)
        Return JsonConvert.SerializeObject(Value, Formatting.Indented)
    End Function

    ''' <summary>
    ''' A missing Path is first created as an empty file, so the read below does not fail for a
    ''' missing file and the empty text goes to the deserializer.
    ''' </summary>
    Public Function LoadJSON(Of T)(Path As String) As Object
        If (System.IO.File.Exists(Path) = False) Then
            System.IO.File.Create(Path).Dispose()
        End If
        Dim Text As String = System.IO.File.ReadAllText(Path)
        Return JSONToStruct(Of T)(Text)
    End Function

    Public Sub SaveJSON(ByVal Path As String, ByVal Value As Object)
        If FileExist(Path) = False Then System.IO.File.Create(Path).Dispose()

        ' Written indented so the file stays readable by hand.
        Dim strText As String = JsonConvert.SerializeObject(Value, Newtonsoft.Json.Formatting.Indented)
        System.IO.File.WriteAllText(Path, strText)
    End Sub

    Sub loadOptionsQuestLog()
        Try
            Dim path As String = String.Format("{0}\data files\questlog.json", Application.StartupPath)
            ' A missing file is first written by the save routine, which resets the record, so the
            ' read below finds a file.
            If Not FileExist(path) Then saveOptionsQuestLog()

            Dim strText As String = IO.File.ReadAllText(path)
            OptionsQuestLog = JsonConvert.DeserializeObject(Of OptionsQuestLogRec)(strText)

            'Esto es muy util para cuando los datos aun no se escribieron
            Dim x As Byte
            Dim optx As Byte
            ' Scans slots 1 to 15 for the selected character's name and records the first empty
            ' slot in optx. If the last pass finds no match, it claims that empty slot, or wipes
            ' the record and takes slot 1 when no slot is empty. Example: slots 1 to 3 hold other
            ' names and slot 4 is empty, so optx becomes 4 and playerQuestLogTemp is set to 4.
            ' Slot 0 is never used.
            For x = 1 To 15
                If OptionsQuestLog.Player(x).Name = CharData(SelectedChar).Name Then
                    playerQuestLogTemp = x
                    Exit For
                ElseIf String.IsNullOrEmpty(OptionsQuestLog.Player(x).Name) Then
                    If optx = 0 Then optx = x
                End If
                If x = 15 Then
                    If optx = 0 Then
                        ' Resets the whole record, dropping every other character's slot, before
                        ' Player is rebuilt with 16 entries.
                        OptionsQuestLog = Nothing
                        ReDim OptionsQuestLog.Player(15)
                        playerQuestLogTemp = 1
                        OptionsQuestLog.Player(playerQuestLogTemp).Name = CharData(SelectedChar).Name
                    Else
                        playerQuestLogTemp = optx
                        OptionsQuestLog.Player(optx).Name = CharData(SelectedChar).Name
                    End If
                End If
            Next

            ' Copies quest ids from entries 1 to 6 of the slot's QuestList and skips values
            ' outside 1 to 255. QuestLog is created on the first id kept and is appended to, not
            ' cleared.
            For x = 1 To 6
                If IsNothing(OptionsQuestLog.Player(playerQuestLogTemp).QuestList) = False Then
                    If OptionsQuestLog.Player(playerQuestLogTemp).QuestList(x) > 0 AndAlso OptionsQuestLog.Player(playerQuestLogTemp).QuestList(x) <= 255 Then
                        If IsNothing(QuestLog) Then QuestLog = New List(Of Integer)
                        QuestLog.Add(OptionsQuestLog.Player(playerQuestLogTemp).QuestList(x))
                    End If
                End If
            Next
        Catch ex As Newtonsoft.Json.JsonReaderException
            ' When the parse fails, the file is rewritten with a fresh empty record, and QuestLog
            ' and the slot choice are left unset.
            saveOptionsQuestLog(True)
        Catch ex As Newtonsoft.Json.JsonSerializationException
            saveOptionsQuestLog(True)
        End Try
    End Sub

    ''' <summary>
    ''' forceError asks for a reset: Player is rebuilt as 16 entries (0 to 15), each with a
    ''' QuestList of 7 entries (0 to 6), before the record is written.
    ''' </summary>
    Sub saveOptionsQuestLog(Optional forceError As Boolean = False)
        Try
            Dim path As String = Application.StartupPath & "\data files\questlog.json"

            If FileExist(path) = False Then
                System.IO.File.Create(path).Dispose()
                ' A newly created file also forces the reset, so a first run writes a complete
                ' empty structure instead of whatever OptionsQuestLog holds.
                forceError = True
            End If

            If forceError Then
                ReDim OptionsQuestLog.Player(15)

                For x As Integer = 0 To 15
                    ReDim OptionsQuestLog.Player(x).QuestList(6)
                Next
            End If

            ' Trims Player to upper bound 15 so the file holds at most 16 slots; shorter arrays
            ' are left as they are.
            If IsNothing(OptionsQuestLog.Player) = False AndAlso UBound(OptionsQuestLog.Player) > 15 Then
                ReDim Preserve OptionsQuestLog.Player(15)
            End If
            Dim strText As String = JsonConvert.SerializeObject(OptionsQuestLog, Formatting.Indented)
            System.IO.File.WriteAllText(path, strText)
        Catch ex As Newtonsoft.Json.JsonSerializationException
        End Try
    End Sub

    Function loadInterface() As Boolean
        Try
            Dim path As String = String.Format("{0}\data files\interface.json", GetAppPath)
            ' Returns False when the file is absent or its JSON cannot be read, so callers can
            ' fall back to their own layout.
            If FileExist(path) = False Then Return False

            Dim strText As String = IO.File.ReadAllText(path)
            OptionsInterface = JsonConvert.DeserializeObject(Of OptionsInterfaceRec)(strText)
            ' Resizes Pos to 84 entries (0 to 83) and keeps the loaded values. A file with fewer
            ' positions gains Nothing entries, and one with more is truncated.
            ReDim Preserve OptionsInterface.Pos(83)
            Return True
        Catch ex As Newtonsoft.Json.JsonSerializationException
            GetExceptionInfo(ex, "", False)
            Return False
        Catch ex As Newtonsoft.Json.JsonReaderException
            GetExceptionInfo(ex, "", False)
            Return False
        End Try
    End Function

    Sub saveInterface()
        Dim path As String = String.Format("{0}\data files\interface.json", GetAppPath)
        Try
            If FileExist(path) = False Then System.IO.File.Create(path).Dispose()

            ReDim Preserve OptionsInterface.Pos(83)
            ' Every gap is filled with a zero Vector2, so the written file carries all 84
            ' positions.
            For offset As Integer = 0 To 83
                If OptionsInterface.Pos(offset) Is Nothing Then OptionsInterface.Pos(offset) = New Vector2(0, 0)
            Next

            SaveJSON(path, OptionsInterface)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Function LoadGameCards(text As String) As List(Of clsGameCard)
        Dim objson As List(Of clsGameCard) = New List(Of clsGameCard)()

        Try

            ' Walks the value of the parsed object's last property and builds one clsGameCard per
            ' element from its named tokens; a token that is absent reaches the constructor as
            ' Nothing.
            Dim App As JObject = JObject.Parse(text)

            For Each item As JToken In App.Last.Children

                For Each hijo As JToken In item.Children
                    Dim result As clsGameCard
                    result = New clsGameCard(hijo.SelectToken("id"), hijo.SelectToken("minRating"), hijo.SelectToken("rating"), hijo.SelectToken("currency"), hijo.SelectToken("estado"), hijo.SelectToken("name"), hijo.SelectToken("description"), hijo.SelectToken("image"), hijo.SelectToken("category"), hijo.SelectToken("price"))
                    objson.Add(result)
                Next

                ' Returns after the first pass, so only the last property's value is read. A parse
                ' error or an empty value yields Nothing.
                Return objson
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        Return Nothing

    End Function

    Function GetPurchaseStatus(text As String) As clsAPIResponse

        Dim objson As List(Of clsAPIResponse) = New List(Of clsAPIResponse)()

        Dim App As JObject = JObject.Parse(text)

        Dim result As clsAPIResponse

        ' Reads the top-level resultado, ordenid and mensaje tokens. Nothing here catches a parse
        ' error, so invalid text throws to the caller.
        result = New clsAPIResponse(App.SelectToken("resultado"), App.SelectToken("ordenid"), App.SelectToken("mensaje"))

        Return result

    End Function

End Module

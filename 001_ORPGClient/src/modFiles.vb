' Finds out how many numbered graphic files exist for each texture category, and loads or saves
' small client settings: the app name, the local version number and connection settings.
' CheckGraphicFiles builds each candidate path with LoadGraphicPath and counts files in order
' until the first gap. The count is stored in GraphicFiles, indexed by MyTexture value.
' Load_Version fills PublicVersion from the same file Switch_Version writes, and CheckVersion
' compares it against a version number fetched from the web. If they differ, or the game is under
' maintenance, it starts the launcher and shuts the game down, unless the pfx file is present.
Imports System.IO
Imports Newtonsoft
Module modFiles
    Public Args As String()

    Public Structure GraphicFileRec
        Dim Max As UShort
    End Structure

    ''' <summary>
    ''' VB array bounds are inclusive, so this holds indices 0 through MyTexture.Count, and every
    ''' enum value can be used as an index.
    ''' </summary>
    Public GraphicFiles(MyTexture.Count) As GraphicFileRec

    ''' <summary>
    ''' Values run in order from Tex_View = 0 to pet = 33, and Count = 34. LoadGraphicPath uses the
    ''' same numbers for its Select Case.
    ''' </summary>
    Public Enum MyTexture
        Tex_View = 0
        Tileset = 1
        Player
        PlayerPortrait
        npc
        demo
        hair
        Paperdoll
        item
        PlayerBackground
        resource
        animation
        spell
        Button
        ButtonHover
        ButtonClick
        UI
        Target
        Bar
        Fog
        Faceset
        Projectil
        Card
        CardIcon
        Gif
        MapAnimation
        Parallax
        Award
        Font
        Misc
        Worldmap
        mount
        mountHover
        pet
        Count
    End Enum

    ''' <summary>
    ''' Texture defaults to 0 (Tex_View), which means scan every category from 1 to Count - 1. Any
    ''' positive value rescans only that one category.
    ''' </summary>
    Sub CheckGraphicFiles(Optional Texture As MyTexture = Nothing)
        Dim i As Integer
        Dim x As Integer
        Dim iStartIdx As Integer = IIf(CInt(Texture) > 0, Texture, 1)
        Dim iEndIdx As Integer = IIf(CInt(Texture) > 0, Texture, MyTexture.Count - 1)

        For i = iStartIdx To iEndIdx
            ' Numbering starts at 1 and stops at the first missing file, so if 1, 2 and 3 exist
            ' but 4 does not, Max becomes 3 even when 5 exists.
            x = 1
            GraphicFiles(i).Max = 0
            Do While FileExist($"{GetAppPath()}{Path.DirectorySeparatorChar + "data files" + Path.DirectorySeparatorChar + "graphics" + Path.DirectorySeparatorChar}{LoadGraphicPath(i, x)}.DSO")
                GraphicFiles(i).Max += 1
                x += 1
            Loop
        Next
    End Sub

    ''' <summary>
    ''' Index must be a MyTexture value. For indices with no case, such as 0 and 32 (mountHover), it
    ''' returns the literal "Nothing", so the scan looks for a file of that name.
    ''' </summary>
    Public Function LoadGraphicPath(Index As Integer, Num As Integer) As String
        Select Case Index
            Case 1
                Return $"{Path.DirectorySeparatorChar}tilesets{Path.DirectorySeparatorChar}{Num}"
            Case 2
                Return "sprites\sprite_player\" & Num
            Case 3
                Return $"sprites{Path.DirectorySeparatorChar}sprite_player{Path.DirectorySeparatorChar}{Num}_b"
            Case 4
                Return "sprites\sprite_npc\" & Num
            Case 5
                Return "GUI\demo\" & Num
            Case 6
                Return $"sprites{Path.DirectorySeparatorChar}sprite_hair{Path.DirectorySeparatorChar}{Num}"
            Case 7
                Return "sprites\sprite_texture\" & Num
            Case 8
                Return "icons\" & Num
            Case 9
                Return "playerbackground\" & Num
            Case 10
                Return "resources\" & Num
            Case 11
                Return "animations\" & Num
            Case 12
                Return "spellicons\" & Num
            Case 13
                Return "GUI\buttons\" & Num
            Case 14
                Return "GUI\buttons\" & Num & "_h"
            Case 15
                Return "GUI\buttons\" & Num & "_c"
            Case 16
                Return "GUI\" & Num
            Case 17
                Return "target\" & Num
            Case 18
                Return "bars\" & Num
            Case 19
                Return "fogs\" & Num
            Case 20
                Return $"sprites{Path.DirectorySeparatorChar}sprite_face{Path.DirectorySeparatorChar}{Num}"
            Case 21
                Return "projectiles\" & Num
            Case 22
                Return "cards\" & Num
            Case 23
                Return "cards\" & Num & "_m"
            Case 24
                Return $"GUI{Path.DirectorySeparatorChar}gif{Path.DirectorySeparatorChar}{Num}"
            Case 25
                Return "mapanim\" & Num
            Case 26
                Return "parallax\" & Num
            Case 27
                Return $"GUI{Path.DirectorySeparatorChar}awards{Path.DirectorySeparatorChar}{Num}"
            Case 28
                Return $"fonts{Path.DirectorySeparatorChar}{Num}"
            Case 29
                Return $"misc{Path.DirectorySeparatorChar}{Num}"
            Case 30
                Return $"GUI{Path.DirectorySeparatorChar}worldmap{Path.DirectorySeparatorChar}{Num}"
            Case 31
                Return $"sprites{Path.DirectorySeparatorChar}sprite_mount{Path.DirectorySeparatorChar}{Num}"
            Case 33
                Return $"sprites{Path.DirectorySeparatorChar}sprite_pet{Path.DirectorySeparatorChar}{Num}"
            Case Else
                Return "Nothing"
        End Select
    End Function


#Region "Files"
    Public ClientData As ClientDataRec
    Public Structure ClientDataRec
        Dim AppName As String
    End Structure

    ''' <summary>
    ''' With Save = False and no file on disk, the method returns and leaves ClientData unchanged.
    ''' With Save = True, the file is created if needed.
    ''' </summary>
    Sub File_ClientData(Save As Boolean)
        Dim filename As String
        Dim F As Integer
        Dim Json As String = New String("")

        Try
            filename = GetAppPath() & "\data files\client.DSO"
            If Not System.IO.File.Exists(filename) And Save = False Then Exit Sub
            F = FreeFile()
            FileOpen(F, filename, OpenMode.Binary, IIf(Save, OpenAccess.Write, OpenAccess.Read))

            Select Case Save
                Case True
                    ' AppName is overwritten with a fixed value before every save, so whatever was
                    ' loaded earlier is not written back.
                    ClientData.AppName = "mygames"
                    FilePutObject(F, StructToJSON(ClientData))
                Case Else
                    FileGetObject(F, Json)
                    ClientData = JSONToStruct(Of ClientDataRec)(Json)
            End Select
            FileClose(F)

        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the version as a binary object, which Load_Version reads back into PublicVersion.
    ''' Exceptions here are not caught.
    ''' </summary>
    Sub Switch_Version(Version As Integer)
        Dim F As Integer
        Dim filename As String
        F = FreeFile()
        filename = GetAppPath() & $"\data files\version.DSO"
        FileOpen(F, filename, OpenMode.Binary, OpenAccess.Write)

        FilePutObject(F, Version)
        FileClose(F)
    End Sub

    Sub Load_Version()
        Dim filename As String = $"{GetAppPath()}\data files\version.DSO"
        Dim F As Integer

        Try
            F = FreeFile()
            FileOpen(F, filename, OpenMode.Binary, OpenAccess.Read)

            FileGetObject(F, PublicVersion)
            FileClose(F)

        Catch ex As Exception
            ' FreeFile returns a positive number, so this check closes the handle only when one
            ' was allocated before the failure.
            If F > 0 Then FileClose(F)
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns the version read from the web, or 0 if fetching or converting it throws.
    ''' </summary>
    Function CheckVersion() As Integer
        Dim Text As Integer
        Dim url As String = "http://updates.example/downloads/update/version.txt"
        Dim pfxFile As String = $"{GetAppPath()}\vbdarkstory.pfx"
        Try
            Text = CInt(LoadFromWeb(url, True))

            ' A version of zero or below is treated as a mismatch. The launcher is started and the
            ' game destroyed only when the pfx file is absent.
            If PublicVersion <> Text Or Text <= 0 Then
                If FileExist(pfxFile) = False Then
                    RunLauncher()
                    DestroyGame()
                End If
            End If

            ' The maintenance status is checked only when the pfx file is absent, so its presence
            ' skips both the version check and the maintenance check.
            If FileExist(pfxFile) = False Then
                Maintenance = Convert.ToBoolean(LoadFromWeb("http://status.example/main/office/api/gamestatus/text/darkstory", False))
                If Maintenance Then
                    RunLauncher()
                    DestroyGame()
                End If
            End If


            Return Text
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, False)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Leaves Connection unchanged when connection.json does not exist. Only JSON serialization
    ''' errors are caught here; any other exception reaches the caller.
    ''' </summary>
    Sub Load_Connection()
        Try
            Dim filePath As String = $"{GetAppPath()}\connection.json"
            If Not FileExist(filePath) Then Exit Sub

            Connection = LoadJSON(Of ConnectionRec)(filePath)
        Catch ex As Newtonsoft.Json.JsonSerializationException
            GetExceptionInfo(ex, True, False)
        End Try
    End Sub
End Module

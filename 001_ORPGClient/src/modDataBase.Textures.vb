Partial Module modDataBase

    ''' <summary>
    ''' Writes map{mapNum}.map with FilePutObject in exactly the order and types Load_Map reads
    ''' them, so a saved map loads back unchanged. An existing file is replaced, so a smaller map
    ''' leaves no bytes of the old one behind.
    ''' </summary>
    Public Sub SaveMap(ByVal mapNum As Integer)
        Dim fileId As Integer
        Dim fileName As String = GetMapPath(mapNum)
        Try
            If System.IO.File.Exists(fileName) Then
                WaitingForFile(fileName)
                System.IO.File.Delete(fileName)
            End If
            fileId = FreeFile()
            FileOpen(fileId, fileName, OpenMode.Binary, OpenAccess.Write)
            FilePutObject(fileId, Map.Name)
            FilePutObject(fileId, Map.ESName)
            FilePutObject(fileId, Map.Region)
            FilePutObject(fileId, Map.Image)
            FilePutObject(fileId, Map.Revision)
            FilePutObject(fileId, Map.Moral)
            FilePutObject(fileId, Map.Up)
            FilePutObject(fileId, Map.Down)
            FilePutObject(fileId, Map.Left)
            FilePutObject(fileId, Map.Right)
            FilePutObject(fileId, Map.BootMap)
            FilePutObject(fileId, Map.BootX)
            FilePutObject(fileId, Map.BootY)
            FilePutObject(fileId, Map.MaxX)
            FilePutObject(fileId, Map.MaxY)
            For x As Integer = 0 To Map.MaxX
                For y As Integer = 0 To Map.MaxY
                    FilePutObject(fileId, Map.Tile(x, y).Data1)
                    FilePutObject(fileId, Map.Tile(x, y).Data2)
                    FilePutObject(fileId, Map.Tile(x, y).Data3)
                    FilePutObject(fileId, Map.Tile(x, y).Data4)
                    FilePutObject(fileId, Map.Tile(x, y).DirBlock)
                    FilePutObject(fileId, Map.Tile(x, y).Type)
                    FilePutObject(fileId, Map.Tile(x, y).Topo)
                    FilePutObject(fileId, Map.Tile(x, y).DataTopo1)
                Next
            Next
            For i = 1 To 50
                FilePutObject(fileId, Map.Npc(i))
            Next
            FilePutObject(fileId, Map.Fog)
            FilePutObject(fileId, Map.FogOpacity)
            FilePutObject(fileId, Map.FogSpeed)
            FilePutObject(fileId, Map.tileA)
            FilePutObject(fileId, Map.tileB)
            FilePutObject(fileId, Map.DayNight)
            FilePutObject(fileId, Map.Parallax)
            FilePutObject(fileId, Map.ParallaxType)
            FilePutObject(fileId, Map.Ambience)
            FilePutObject(fileId, Map.NightAlpha)
            FilePutObject(fileId, Map.Instance_Max)
            FilePutObject(fileId, Map.MapCondition)
            FilePutObject(fileId, Map.Puzzle.A)
            FilePutObject(fileId, Map.Puzzle.B)
            FilePutObject(fileId, Map.Puzzle.C)
            FilePutObject(fileId, Map.Puzzle.D)
            FilePutObject(fileId, Map.Drill.A)
            FilePutObject(fileId, Map.Drill.B)
            FilePutObject(fileId, Map.Drill.C)
            FilePutObject(fileId, Map.Drill.D)
            FilePutObject(fileId, Map.tileOffset.x)
            FilePutObject(fileId, Map.tileOffset.y)
            FilePutObject(fileId, Map.BackgroundColor)
            FilePutObject(fileId, Map.PlayerStore)
            FileClose(fileId)
        Catch ex As Exception
            FileClose(fileId)
            GetExceptionInfo(ex, NameOf(SaveMap), False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the numbered textures graphics\{subFolder}1.DSO .. Max.DSO of one MyTexture group into
    ''' textures, sized 0 to the group's count. Missing files are skipped unless requireFile is set,
    ''' in which case the first missing file throws like initButtons; keepLoaded keeps textures
    ''' already present, as initHairs does, instead of reading them again.
    ''' </summary>
    Public Sub Init_Texture(ByRef textures() As SFML.Graphics.Texture, ByVal textureType As MyTexture, ByVal subFolder As String, Optional ByVal keepLoaded As Boolean = False, Optional ByVal requireFile As Boolean = False)
        Dim filePath As String
        ReDim Preserve textures(0 To GraphicFiles(textureType).Max)
        For i As Integer = 1 To GraphicFiles(textureType).Max
            If keepLoaded AndAlso Not IsNothing(textures(i)) Then Continue For
            filePath = $"{GetAppPath()}\data files\graphics\{subFolder}{i}.DSO"
            If Not requireFile AndAlso Not System.IO.File.Exists(filePath) Then Continue For
            BitMapToTexture(textures(i), ReadFile(filePath))
        Next
    End Sub

    ''' <summary>
    ''' Loads graphics\GUI\{index}.DSO once. initUI calls it for every sprite, and other callers
    ''' for the one they draw (such as 107 of the player store), flagged Default or not; the sizes
    ''' of the buy and sell shops (24) and the footprints (50) come from sprites no list flags.
    ''' </summary>
    Public Sub loadUITexture(ByVal index As Integer)
        If IsNothing(Tex_UI) OrElse index < 1 OrElse index > UBound(Tex_UI) Then Exit Sub
        If Tex_UI(index).graphic.loaded Then Exit Sub
        Dim filePath As String = $"{GetAppPath()}\data files\graphics\GUI\{index}.DSO"
        If Not System.IO.File.Exists(filePath) Then Exit Sub
        Tex_UI(index).graphic.loaded = BitMapToTexture(Tex_UI(index).graphic.texture, ReadFile(filePath))
    End Sub

    ''' <summary>
    ''' Loads, once, the paperdoll sheet (sprites\sprite_texture) that item itemNum is drawn with.
    ''' </summary>
    Public Sub loadPaperdollTexture(ByVal itemNum As Integer)
        If itemNum < 1 OrElse itemNum > UBound(Item) Then Exit Sub
        Dim textureNum As Integer = Item(itemNum).Paperdoll.sprite
        If textureNum < 1 OrElse textureNum > GraphicFiles(MyTexture.Paperdoll).Max Then Exit Sub
        If IsNothing(PaperDollGFX) OrElse textureNum > UBound(PaperDollGFX) Then Exit Sub
        If Not IsNothing(PaperDollGFX(textureNum)) Then Exit Sub
        Dim filePath As String = $"{GetAppPath()}\data files\graphics\sprites\sprite_texture\{textureNum}.DSO"
        If Not System.IO.File.Exists(filePath) Then Exit Sub
        BitMapToTexture(PaperDollGFX(textureNum), ReadFile(filePath))
    End Sub

End Module

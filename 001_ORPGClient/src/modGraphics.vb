' Sets up the client's SFML render window and every texture array, loads a fixed group of textures
' up front, draws two small overlays (direction arrows and facesets), and frees the textures on
' shutdown. InitGraphics must run after GraphicFiles is filled, because each ReDim takes its bound
' from a category's Max. DestroyGraphics walks those same bounds and resets the counts to zero
' only at the end. initUI sets each UI slot's Default flag through loadUIDefault before it calls
' loadUITexture for that slot. DrawFaceset loads textures on demand: the first call starts a
' background load and draws nothing, and later calls draw once the texture has arrived.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports SFML.Graphics
Imports SFML.Audio
Imports SFML.System
Imports irrKlang

Partial Module modGraphics
    Public IsMouseClicked As Boolean
    Public TileToLoadProgress As SByte '0 - finding out needed TileSets | 1 - Loading needed TileSets
    Public TileToLoad(0 To 3) As TileToLoadRec
    Public PaperdollSprite(0 To 3) As PaperdollSpriteRec

    ''' <summary>
    ''' P/Invoke declaration of the Windows GDI GetDeviceCaps function, which returns the device
    ''' capability selected by nIndex for the given device context handle.
    ''' </summary>
    Public Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' All errors are caught and passed to GetExceptionInfo, so a failure part-way through leaves
    ''' every later array unsized and every later texture unloaded.
    ''' </summary>
    Public Sub InitGraphics()
        Try
            ' Tex_Tileset gets slots 0..Max, but the loop starts at 1, so slot 0 keeps a Nothing
            ' TileTexture array; DisposeTileTexture checks for that.
            ReDim Tex_Tileset(0 To GraphicFiles(1).Max)
            For i As Integer = 1 To GraphicFiles(1).Max
                ' A companion file with the "_b" suffix decides the slot count: for example,
                ' tileset 5 with its "_b.DSO" file present gets TileTexture(0 To 3), and without
                ' it gets TileTexture(0 To 0).
                If System.IO.File.Exists(String.Concat(GetAppPath(), "\data files\graphics\", LoadGraphicPath(1, i), "_b", ".DSO")) Then
                    ReDim Tex_Tileset(i).TileTexture(0 To 3)
                Else
                    ReDim Tex_Tileset(i).TileTexture(0 To 0)
                End If
            Next

            ' Each array runs from 0 to its category's Max, so file numbers 1..Max index directly.
            ' Tex_Hair and Tex_CustomHair are both sized from category 6.
            ReDim Tex_UI(0 To GraphicFiles(16).Max)
            ReDim Tex_Item(0 To GraphicFiles(8).Max)
            ReDim Tex_PlayerBackground(0 To GraphicFiles(9).Max)
            ReDim Tex_Hair(0 To GraphicFiles(6).Max)
            ReDim Tex_CustomHair(0 To GraphicFiles(6).Max)
            ReDim Tex_Player(0 To GraphicFiles(2).Max)
            ReDim Tex_CustomPlayer(0 To GraphicFiles(3).Max)
            ReDim Tex_Npc(0 To GraphicFiles(4).Max)
            ReDim Tex_Buttons(0 To GraphicFiles(13).Max)
            ReDim Tex_Buttons_H(0 To GraphicFiles(14).Max)
            ReDim Tex_Buttons_C(0 To GraphicFiles(15).Max)
            ReDim PaperDollGFX(0 To GraphicFiles(7).Max)
            ReDim AnimationsGFX(0 To GraphicFiles(11).Max)
            ReDim Tex_SpellIcon(0 To GraphicFiles(12).Max)
            ReDim Tex_Fogs(0 To GraphicFiles(19).Max)
            ReDim Tex_Faceset(0 To GraphicFiles(20).Max)
            ReDim Tex_Cards(0 To GraphicFiles(22).Max)
            ReDim Tex_Gifs(0 To GraphicFiles(24).Max)
            ReDim Tex_Awards(0 To GraphicFiles(27).Max)
            ReDim Tex_Misc(0 To GraphicFiles(29).Max)
            ReDim Tex_Worldmap(0 To GraphicFiles(30).Max)
            ReDim Tex_Mount(0 To GraphicFiles(31).Max)
            ' The window is created on the picture box's handle, so SFML draws inside that form
            ' control instead of opening a separate window.
            GameWindow = New RenderWindow(frmMainGame.picscreen.Handle)
            If Options.VSync = True Then
                GameWindow.SetVerticalSyncEnabled(True)
            End If

            ' The frame limit is applied whether or not VSync was turned on.
            GameWindow.SetFramerateLimit(Options.GetFPSLimit())

            Init_Fonts()
            ' Sets Default flags for the login screen only; value -1 matches none of the
            ' value-specific cases in loadUIDefault.
            initUI(UIEnum.UI_MENU_LOGIN, -1)
            Init_Texture(Tex_Fonts, MyTexture.Font, "fonts\", False, False)
            Init_Texture(Tex_Target, MyTexture.Target, "target\", False, False)
            Init_Texture(AnimationsGFX, MyTexture.animation, "animations\", False, False)
            loadingTextures += 1
            Init_Texture(Tex_Resources, MyTexture.resource, "resources\", False, False)
            Init_Texture(Tex_Bars, MyTexture.Bar, "bars\", False, False)
            Init_Texture(Tex_Parallax, MyTexture.Parallax, "parallax\", False, False)
            Init_Texture(Tex_MapAnim, MyTexture.MapAnimation, "mapanim\", False, False)
            Init_Texture(Tex_Projectil, MyTexture.Projectil, "projectiles\", False, False)

            InitMisc()
            initButtons()

            ' Dir returns the folder name when GUI\demo exists and an empty string otherwise, so
            ' the lowercased comparison loads demo textures only when that folder is present.
            If LCase(Dir(String.Concat(GetAppPath(), "\data files\graphics\", "GUI\demo"), FileAttribute.Directory)) = "demo" Then
                LoadDemoTextures()
            End If

            ' The white texture file is read as base64 text, decoded to a Bitmap, re-encoded as
            ' PNG into memory, and then handed to SFML as a stream. TempBitmap is kept and
            ' disposed later in DestroyGraphics.
            If FileExist(String.Concat(GetAppPath(), "\data files\graphics\", "misc\white.DSO")) Then
                Dim filePath As String = String.Concat(GetAppPath(), "\data files\graphics\", "misc\white.DSO")
                Dim base64 As String = ReadFile(filePath, True)
                TempBitmap = DirectCast(GetImageFromFile(base64), Bitmap)
                Dim stream As New MemoryStream()
                TempBitmap.Save(stream, ImageFormat.Png)
                Tex_White = New SFML.Graphics.Texture(stream)
                stream.Dispose()
            End If
        Catch e As Exception
            GetExceptionInfo(e, NameOf(InitGraphics), False)
        End Try
    End Sub
    ''' <summary>
    ''' Only ever sets Default to True and never clears it. VB runs just the first Case that
    ''' matches, so a sprite listed in several cases follows the earliest one. For example, 79 and
    ''' 213 take the SHOP/GUI_GAMEMENU case, and 51 takes the broad GUI_GAMEMENU case, so the value
    ''' = 4 case applies only to 164.
    ''' </summary>
    Public Sub loadUIDefault(sprite As UShort, uiIndex As UIEnum, Optional value As Short = -1)
        Select Case sprite
            ' Sprites in this list return before the second Select, so this routine never marks
            ' them as default.
            Case 63, 81, 82, 117, 145, 182, 183, 184, 207, 219
                Return
        End Select
        Select Case sprite
            Case 73, 79, 104, 213
                If uiIndex = UIEnum.SHOP Or uiIndex = UIEnum.GUI_GAMEMENU Then Tex_UI(sprite).Default = True
            Case 1, 2, 4, 7, 8, 14 To 17, 18 To 19, 21, 23, 26, 30 To 31, 35, 37, 39, 221, 41 To 43, 49, 51 To 55, 57, 57 To 60, 64 To 65, 67, 70, 72 To 77, 79 To 80, 90 To 91, 93, 96, 99, 167, 102 To 105, 119, 121, 123, 135 To 140, 144, 146 To 151, 153 To 154, 161, 166, 168, 170, 174, 176, 71, 169, 129 To 134, 177, 180 To 181, 185 To 186, 213, 172, 142 To 143, 152, 155 To 160, 214
                If uiIndex = UIEnum.GUI_GAMEMENU Then Tex_UI(sprite).Default = True
            Case 9, 188
                If uiIndex = UIEnum.RANK Or uiIndex = UIEnum.EVENTS Then Tex_UI(sprite).Default = True
            Case 36, 187
                ' For example, sprite 36 with GUI_GAMEMENU and value 1 is marked, but with value 2
                ' it is left unchanged.
                If uiIndex = UIEnum.GUI_GAMEMENU And value = 1 Then Tex_UI(sprite).Default = True
            Case 141, 163
                If uiIndex = UIEnum.GUI_GAMEMENU And value = 3 Then Tex_UI(sprite).Default = True
            Case 51, 164
                If uiIndex = UIEnum.GUI_GAMEMENU And value = 4 Then Tex_UI(sprite).Default = True
            Case 106, 115
                If uiIndex = UIEnum.GUI_GAMEMENU And value = 2 Then Tex_UI(sprite).Default = True
            Case 101
                If uiIndex = UIEnum.MINIGAMES Then Tex_UI(sprite).Default = True
            Case 3, 94, 165, 202
                If uiIndex = UIEnum.CASHSHOP Then Tex_UI(sprite).Default = True
            Case 11 To 13, 20, 25, 47 To 48, 61 To 62, 68 To 69, 95, 97, 114, 120, 122, 179, 223
                If uiIndex = UIEnum.UI_MENU_LOGIN Then Tex_UI(sprite).Default = True
            Case 89
                If uiIndex = UIEnum.REGISTER Then Tex_UI(sprite).Default = True
            Case 78, 116
                If uiIndex = UIEnum.ACCOUNT Then Tex_UI(sprite).Default = True
            Case 171
                ' Sprite 171 is marked for every screen.
                Tex_UI(sprite).Default = True
            Case 98
                If uiIndex = UIEnum.SETTINGS Then Tex_UI(sprite).Default = True
            Case 22, 32 To 34
                If uiIndex = UIEnum.UI_MENU_NEWCHAR Then Tex_UI(sprite).Default = True
            Case 28
                If uiIndex = UIEnum.FRIENDSELECTIONPROMPT Then Tex_UI(sprite).Default = True
            Case 6, 10, 100
                If uiIndex = UIEnum.CREDITS Then Tex_UI(sprite).Default = True
            Case 175
                If uiIndex = UIEnum.DUNGEON Then Tex_UI(sprite).Default = True
            Case 229 To 231
                If uiIndex = UIEnum.STRENGTHGAME Then Tex_UI(sprite).Default = True
            Case 232 To 233
                If uiIndex = UIEnum.SPINNERWHEEL Then Tex_UI(sprite).Default = True
        End Select


    End Sub
    Public Sub initUI(Optional uiIndex As UIEnum = UIEnum.UI_MENU_LOGIN, Optional value As Short = -1)
        Try
            Dim filePath As String
            ' Starts at 1, so UI slot 0 is never flagged or loaded here.
            For index As Integer = 1 To UBound(Tex_UI)
                loadUIDefault(CUShort(index), uiIndex, value)
                filePath = String.Concat(System.Windows.Forms.Application.StartupPath, "\data files\graphics\GUI\" & index & ".DSO")

                ' Runs after loadUIDefault, so the slot's Default flag is already set when its
                ' texture loader is called.
                loadUITexture(CUShort(index))
            Next
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' For the memory case, value(0) is the texture number and value(1) is a MyTexture value whose
    ''' name goes into the message. Passing no array returns silently, and none does nothing.
    ''' </summary>
    Public Sub ExceptionBox(_ExceptionType As _ExceptionType, Optional value() As Integer = Nothing)
        Select Case _ExceptionType
            Case _ExceptionType.none
            Case _ExceptionType.memory
                If IsNothing(value) = True Then Return
                Dim msgStr As String = "Not enough graphic memory!" & vbNewLine

                msgStr &= "Failed to load texture #" & value(0) & " " & GetNewEnumName(Of MyTexture)(CUShort(value(1)))
                MsgBox(msgStr)
        End Select
    End Sub
    ''' <summary>
    ''' Texture is passed ByRef, so the caller's variable becomes Nothing; a second call does
    ''' nothing, and later IsNothing checks see the texture as gone.
    ''' </summary>
    Public Sub DisposeTexture(ByRef Texture As SFML.Graphics.Texture)
        If IsNothing(Texture) = False Then
            Texture.Dispose()
            Texture = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Walks 0..GraphicFiles(type).Max, so the count must still hold the value the array was sized
    ''' with when this runs.
    ''' </summary>
    Public Sub DisposeTexture(ByRef TextureArray() As Texture, type As MyTexture)
        If IsNothing(TextureArray) Then Exit Sub
        For i As Integer = 0 To GraphicFiles(type).Max
            DisposeTexture(TextureArray(i))
        Next
    End Sub
    ''' <summary>
    ''' Uses the player category's count (2) and frees both the Head and Body textures of each
    ''' record.
    ''' </summary>
    Public Sub DisposePlayerTexture(ByRef TextureArray() As PlayerTextureRec)
        If IsNothing(TextureArray) Then Exit Sub
        For i As Integer = 0 To GraphicFiles(2).Max
            DisposeTexture(TextureArray(i).Head)
            DisposeTexture(TextureArray(i).Body)
        Next
    End Sub
    Public Sub DisposeTileTexture()
        If IsNothing(Tex_Tileset) Then Exit Sub
        ' Every tileset slot is walked; the bound checks stop early when Tex_Tileset or a
        ' TileTexture array is shorter.
        For i As Integer = 0 To UBound(Tex_Tileset)
            If i > UBound(Tex_Tileset) Then Exit For
            For j As Integer = 0 To 3
                ' Also handles slot 0, whose TileTexture array was never created by InitGraphics.
                If IsNothing(Tex_Tileset(i).TileTexture) Then Exit For
                If j > UBound(Tex_Tileset(i).TileTexture) Then Exit For
                DisposeTexture(Tex_Tileset(i).TileTexture(j))
            Next j
        Next i
    End Sub
    Public Sub DestroyGraphics()
        ' The temporary bitmaps are disposed outside the Try, so a disposal error here is not
        ' routed to GetExceptionInfo.
        If IsNothing(TempBitmap) = False Then
            TempBitmap.Dispose()
        End If
        If IsNothing(TempBitmap1) = False Then
            TempBitmap1.Dispose()
        End If

        Try

            DisposeTileTexture()

            DisposeTexture(Tex_Bars, MyTexture.Bar)
            DisposeTexture(Tex_Resources, MyTexture.resource)
            DisposeTexture(AnimationsGFX, MyTexture.animation)
            DisposeTexture(Tex_Fonts, MyTexture.Font)
            DisposeTexture(Tex_Misc, MyTexture.Misc)
            DisposeTexture(Tex_MapAnim, MyTexture.MapAnimation)
            DisposeTexture(Tex_Parallax, MyTexture.Parallax)

            ' UI, card, fog, faceset and mount arrays hold their textures inside records, so they
            ' are walked from 1 here instead of through the array overload.
            If IsNothing(Tex_UI) = False Then
                For i As Integer = 1 To GraphicFiles(16).Max
                    DisposeTexture(Tex_UI(i).Graphic.Texture)
                Next i
            End If

            If IsNothing(Tex_Cards) = False Then
                For i As Integer = 1 To GraphicFiles(22).Max

                    DisposeTexture(Tex_Cards(i).Texture)
                Next
            End If
            If IsNothing(Tex_Fogs) = False Then
                For i As Integer = 1 To GraphicFiles(19).Max
                    DisposeTexture(Tex_Fogs(i).Texture)
                Next
            End If
            If IsNothing(Tex_Faceset) = False Then
                For i As Integer = 1 To GraphicFiles(20).Max
                    DisposeTexture(Tex_Faceset(i).Texture)
                Next
            End If
            DisposeTexture(Tex_Worldmap, MyTexture.Worldmap)

            DisposeTexture(Tex_Gifs, MyTexture.Gif)
            DisposeTexture(Tex_Demo, MyTexture.demo)

            DisposeTexture(Tex_Awards, MyTexture.Award)
            DisposeTexture(Tex_Projectil, MyTexture.Projectil)

            DisposeTexture(Tex_Target, MyTexture.Target)


            DisposePlayerTexture(Tex_Player)

            DisposeTexture(Tex_Npc, MyTexture.npc)
            DisposeTexture(Tex_Hair, MyTexture.hair)

            DisposeTexture(Tex_Buttons, MyTexture.Button)
            DisposeTexture(Tex_Buttons_H, MyTexture.ButtonHover)
            DisposeTexture(Tex_Buttons_C, MyTexture.ButtonClick)
            DisposeTexture(Tex_Item, MyTexture.item)
            DisposeTexture(Tex_PlayerBackground, MyTexture.PlayerBackground)


            If IsNothing(Tex_Mount) = False Then
                For i As Integer = 1 To GraphicFiles(31).Max
                    DisposeTexture(Tex_Mount(i).Sprite)
                    DisposeTexture(Tex_Mount(i).Hover)
                Next
            End If

            If IsNothing(Tex_White) = False Then
                Tex_White.Dispose()
            End If
            ' The counts are cleared last because the DisposeTexture overloads read
            ' GraphicFiles(...).Max. Clearing them earlier would turn those loops into 0..0 and
            ' leave the textures alive.
            For i As Integer = 1 To 33
                GraphicFiles(i).Max = 0
            Next
        Catch ex As Exception

            GetExceptionInfo(ex, "", False)


        End Try

    End Sub

    ''' <summary>
    ''' First draws a 32x32 patch from Tex_Misc(43), taken at source (0,32) with alpha 50, over the
    ''' tile. It then draws four 8x8 arrow cells, offset by DirArrowX/DirArrowY.
    ''' </summary>
    Public Sub DrawDirections(X As Integer, Y As Integer)
        Dim Rec As Rectangle

        Rec.Y = 24

        Rec.X = 0
        Rec.Width = 32
        Rec.Height = 32

        RenderTexture(Tex_Misc(43), ConvertMapX(X * 32), ConvertMapY(Y * 32), 0, 32, Rec.Width, Rec.Height, Rec.Width, Rec.Height, ColorRGBA(255, 255, 255, 50), GameWindow, 0, False, False, 0, False, Flip.Normal)

        For i As Long = 1 To 4
            ' Each direction picks its column: for example, i = 3 gives source x = 16.
            Rec.X = CInt((i - 1) * 8)
            Rec.Width = 8
            ' The sprite row shows the blocked state: y 16 when that direction is blocked in the
            ' tile's DirBlock, y 8 when it is open.
            If isDirBlocked(Map.Tile(X, Y).DirBlock, CByte(i)) = True Then
                Rec.Y = 16
            Else
                Rec.Y = 8
            End If
            Rec.Height = 8
            RenderTexture(Tex_Misc(43), ConvertMapX(X * 32) + DirArrowX(i), ConvertMapY(Y * 32) + DirArrowY(i), Rec.X, Rec.Y, Rec.Width, Rec.Height, Rec.Width, Rec.Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        Next
    End Sub
    ''' <summary>
    ''' Window falls back to GameWindow, and an index outside the faceset range returns without
    ''' drawing.
    ''' </summary>
    Public Sub DrawFaceset(sprite As UShort, Pos As Vector2, Window As RenderWindow, Optional reSize As Vector2 = Nothing)
        Try
            If IsNothing(Window) Then Window = GameWindow
            If NotValid(sprite, GraphicFiles(20).Max) Then Exit Sub
            If Tex_Faceset(sprite).Loaded = False Then
                ' Loaded is set before the thread starts, so later frames do not start a second
                ' load for the same face; this frame draws nothing.
                Tex_Faceset(sprite).Loaded = True
                Dim loadThread As New Thread(AddressOf LoadTexture)
                StartThread(loadThread, New Tuple(Of MyTexture, UShort, String)(MyTexture.Faceset, sprite, "sprites\sprite_face\"))
                Exit Sub
            End If
            ' Stays Nothing until the background load assigns the texture, so frames in between
            ' skip drawing.
            If IsNothing(Tex_Faceset(sprite).Texture) Then Exit Sub
            Dim WH As New Vector2(CInt(Tex_Faceset(sprite).Texture.Size.X), CInt(Tex_Faceset(sprite).Texture.Size.Y))
            ' Without a reSize argument, a copy of the texture's own size is used, so the face is
            ' drawn at its natural dimensions.
            If IsNothing(reSize) Then reSize = WH.Copy
            RenderTexture(Tex_Faceset(sprite).Texture, Pos.x, Pos.y, 0, 0, reSize.x, reSize.y, WH.x, WH.y, dfColor, Window, 0, False, False, 0, False, Flip.Normal)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

End Module

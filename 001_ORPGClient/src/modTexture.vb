' Holds the client's SFML textures as module-wide arrays, one per asset kind, plus small
' structures that pair textures with each other or with flags. Friend limits all of them to this
' assembly.
Imports SFML.Graphics
Imports SFML.System
Imports ORPGClient.selrivel.client.[lib]

Friend Module modTexture

    ''' <summary>
    ''' Each array is declared without bounds and stays Nothing until sized with ReDim.
    ''' </summary>
    Public Tex_Tileset() As TilesetTextureRec
    Public Tex_Player() As PlayerTextureRec
    Public Tex_UI() As UITextureRec
    Public Tex_Cards() As TextureRec
    Public Tex_Faceset() As TextureRec
    Public Tex_Fogs() As TextureRec

    Public Tex_Pet() As Texture
    Public Tex_Gifs() As Texture
    Public Tex_CustomPlayer() As Texture
    Public Tex_Npc() As Texture
    Public Tex_Item() As Texture
    Public Tex_Resources() As Texture
    Public Tex_Demo() As Texture
    Public PaperDollGFX() As Texture
    Public Tex_PlayerBackground() As Texture
    Public AnimationsGFX() As Texture
    Public Tex_SpellIcon() As Texture
    Public Tex_Buttons() As Texture
    Public Tex_Buttons_H() As Texture
    Public Tex_Buttons_C() As Texture
    Public Tex_Target() As Texture
    Public Tex_Hair() As Texture
    Public Tex_CustomHair() As Texture
    Public Tex_Bars() As Texture
    Public Tex_Projectil() As Texture
    Public Tex_MapAnim() As Texture
    Public Tex_Parallax() As Texture
    Public Tex_Fonts() As Texture
    Public Tex_Misc() As Texture
    Public Tex_Awards() As Texture
    Public Tex_Worldmap() As Texture
    Public Tex_Mount() As MountTextureRec
    Public Tex_White As Texture

    Public Structure PlayerTextureRec
        Dim head As Texture
        Dim body As Texture
    End Structure

    Public Structure MountTextureRec
        Dim sprite As Texture
        Dim hover As Texture
    End Structure


    ''' <summary>
    ''' Structures are value types, so setting loaded on a copied element leaves the array's element
    ''' unchanged; write through the array index.
    ''' </summary>
    Public Structure TextureRec
        Dim loaded As Boolean
        Dim texture As Texture
    End Structure

    ''' <summary>
    ''' graphic nests a TextureRec, so its flag is reached as graphic.loaded.
    ''' </summary>
    Public Structure UITextureRec
        Dim [default] As Boolean
        Dim graphic As TextureRec
    End Structure

End Module

' Draws map animations and bitmap-font text into the SFML game window. DrawMapAnimation picks one
' animation record from MapAnimation and chooses a frame from the shared counters Timer(10),
' Timer(11) and MapAnimLoop, which it also wraps back to their start. It then renders that frame
' from a horizontal strip, or for transport records draws a whole texture plus a darker half-size
' copy. DrawFonte lays out a string glyph by glyph from a 27-column, 4-row font texture, advancing
' by the FontData widths. GetAlphabethName maps glyph indices to characters in the same row ranges
' that DrawFonte uses, and DrawMapAnimation calls DrawFonte for its editor label.
Imports ORPGClient.modEnumerations
Imports ORPGClient.modColor
Imports ORPGClient.modTypes
Imports ORPGClient.modPath
Imports ORPGClient.modTexture
Imports ORPGClient.modGlobals
Imports ORPGClient.modGameLogic
Imports ORPGClient.modText
Imports ORPGClient.modLanguage
Partial Module modGraphics

#Region "Map & Entity Renders"

    ''' <summary>
    ''' Draws animation Index of one MapAnimation table, but only when the record's Layer equals the
    ''' Layer argument. When a CustomPosition is supplied, x and y are screen coordinates; otherwise
    ''' the record's tile position is turned into pixels and passed through ConvertMapX/ConvertMapY.
    ''' </summary>
    Public Sub DrawMapAnimation(ByVal Index As Integer, ByVal Layer As Byte, Optional ByVal CustomPosition As Vector2 = Nothing, Optional ByVal mapAnimIndex As Byte = 0)
        Try
            ' MapAnimation is indexed by the current map's ID unless mapAnimIndex names a table
            ' directly.
            Dim animIndex As Integer = Map.ID
            Dim x As Integer
            Dim y As Integer
            Dim xOffset As Integer
            Dim yOffset As Integer
            Dim frames As Integer
            Dim layerAnim As Integer
            Dim spriteAnim As Integer
            Dim frameAnim As Integer
            Dim looopAnim As Integer
            Dim tranportAnim As Byte
            Dim sizeAnim As Integer
            Dim spriteW As Integer
            Dim spriteH As Integer
            Dim sizeW As Integer
            Dim sizeH As Integer

            Dim tempFrame As Integer

            ' In this branch the position is taken straight from CustomPosition and
            ' xOffset/yOffset stay zero. The Layer argument is not compared here.
            If mapAnimIndex > 0 Then
                animIndex = mapAnimIndex

                With MapAnimation(animIndex).Anim(Index)
                    layerAnim = .Layer
                    spriteAnim = .Sprite
                    frames = .Frames
                    looopAnim = CInt(.Looop)
                    tranportAnim = CByte(.Transport)
                    sizeAnim = .Size
                    x = CustomPosition.X
                    y = CustomPosition.Y
                End With

            Else
                Dim mapAnimX As Integer
                Dim mapAnimY As Integer

                If IsNothing(CustomPosition) Then
                    mapAnimX = MapAnimation(animIndex).Anim(Index).X
                    mapAnimY = MapAnimation(animIndex).Anim(Index).Y
                    xOffset = CInt(MapAnimation(animIndex).Anim(Index).XOffset)
                    yOffset = CInt(MapAnimation(animIndex).Anim(Index).YOffset)

                    ' Only non-transport animations are culled against TileView; transport
                    ' animations are drawn even when their tile lies outside the view.
                    If MapAnimation(animIndex).Anim(Index).Transport = 0 Then
                        If mapAnimX < TileView.left _
                    Or mapAnimX > TileView.right Then _
                    Exit Sub
                        If mapAnimY < TileView.top _
                    Or mapAnimY > TileView.bottom Then _
                    Exit Sub
                    End If

                Else

                    ' With a custom position, the record comes from a fixed table instead of the
                    ' map's own: 48 and 78 both map to 78, and any other map maps to 15.
                    Select Case animIndex
                        Case 48
                            animIndex = 78

                        Case 78
                            animIndex = 78

                        Case Else
                            animIndex = 15

                    End Select

                    xOffset = CInt(MapAnimation(animIndex).Anim(Index).XOffset)
                    yOffset = CInt(MapAnimation(animIndex).Anim(Index).YOffset)

                    mapAnimX = CustomPosition.X
                    mapAnimY = CustomPosition.Y
                    xOffset = 0
                    yOffset = 0

                End If

                layerAnim = MapAnimation(animIndex).Anim(Index).Layer
                spriteAnim = MapAnimation(animIndex).Anim(Index).Sprite
                frames = MapAnimation(animIndex).Anim(Index).Frames
                looopAnim = CInt(MapAnimation(animIndex).Anim(Index).Looop)
                tranportAnim = CByte(MapAnimation(animIndex).Anim(Index).Transport)
                sizeAnim = MapAnimation(animIndex).Anim(Index).Size

                ' Lets callers invoke this once per render layer and get each animation drawn only
                ' on its own layer.
                If Layer <> layerAnim Then _
                Exit Sub

                ' A sprite of zero or less means the slot holds no animation.
                If spriteAnim <= 0 Then _
                Exit Sub

                If IsNothing(CustomPosition) Then
                    ' The sprite must be within the number of loaded map-animation textures before
                    ' Tex_MapAnim is indexed by it.
                    If NotValid(spriteAnim, GraphicFiles(25).Max) Then _
                    Exit Sub

                    ' Centres one quarter-width frame on the tile. For example, a 256-pixel-wide
                    ' texture gives 64-pixel frames, so x = X*32 - (64-32)/2 = X*32 - 16.
                    x = ((MapAnimation(animIndex).Anim(Index).X * 32)) _
                     - ((Tex_MapAnim(spriteAnim).Size.X / 4 - 32) / 2)
                    ' Bottom-aligns the texture with the tile. For example, a 96-pixel-tall
                    ' texture gives y = Y*32 - (96-32) = Y*32 - 64.
                    y = ((MapAnimation(animIndex).Anim(Index).Y * 32)) _
                     - ((Tex_MapAnim(spriteAnim).Size.Y / 1 - 32))

                Else
                    ' Custom positions are shifted up and left by fixed amounts. Table 78 gets a
                    ' further (+10, +32) adjustment.
                    x = CustomPosition.X - 12
                    y = CustomPosition.Y - 42

                    If animIndex = 78 Then
                        x = x + 10
                        y = y + 32
                    End If

                End If

            End If

            ' Sprite 20 is replaced by a lower texture number, lowered by the value
            ' GetClientLanguage returns.
            If spriteAnim = 20 Then spriteAnim = spriteAnim - GetClientLanguage()

            'anim index
            Select Case frames
                Case 0
                    Select Case looopAnim
                        Case 0
                            ' Steps one frame every 250 units of Timer(10). Between 1000 and 1249
                            ' no condition matches, so tempFrame keeps its initial 0, and the
                            ' timer is reset at 1250.
                            If Timer(10) < 250 Then tempFrame = 0
                            If Timer(10) < 500 And Timer(10) >= 250 Then tempFrame = 1
                            If Timer(10) < 750 And Timer(10) >= 500 Then tempFrame = 2
                            If Timer(10) < 1000 And Timer(10) >= 750 Then tempFrame = 3

                            If Timer(10) >= 1250 Then Timer(10) = 0

                        Case 1
                            ' Uneven steps: frame 1 lasts 100 units, frames 2 and 3 last 300 each.
                            ' The counter is reset to 100 rather than 0, so frame 0 only appears
                            ' before the counter first reaches 100, and again between 800 and 849.
                            If MapAnimLoop < 100 Then tempFrame = 0
                            If MapAnimLoop < 200 And MapAnimLoop >= 100 Then tempFrame = 1
                            If MapAnimLoop < 500 And MapAnimLoop >= 200 Then tempFrame = 2
                            If MapAnimLoop < 800 And MapAnimLoop >= 500 Then tempFrame = 3

                            If MapAnimLoop >= 850 Then MapAnimLoop = 100

                    End Select

                Case 1
                    ' A looping ten-frame animation starts at 10. That value survives only while
                    ' Timer(11) is at or above 2450, because every range check below overwrites
                    ' it.
                    If looopAnim = 1 Then tempFrame = 10

                    ' Frame 0 lasts 250 units, frame 1 lasts 200, and frames 2 to 9 last 250 each.
                    ' From 2450 until the reset at 4500, tempFrame stays 0 (or 10 for looping
                    ' records).
                    If Timer(11) < 250 Then tempFrame = 0
                    If Timer(11) < 450 And Timer(11) >= 250 Then tempFrame = 1
                    If Timer(11) < 700 And Timer(11) >= 450 Then tempFrame = 2
                    If Timer(11) < 950 And Timer(11) >= 700 Then tempFrame = 3
                    If Timer(11) < 1200 And Timer(11) >= 950 Then tempFrame = 4
                    If Timer(11) < 1450 And Timer(11) >= 1200 Then tempFrame = 5
                    If Timer(11) < 1700 And Timer(11) >= 1450 Then tempFrame = 6
                    If Timer(11) < 1950 And Timer(11) >= 1700 Then tempFrame = 7
                    If Timer(11) < 2200 And Timer(11) >= 1950 Then tempFrame = 8
                    If Timer(11) < 2450 And Timer(11) >= 2200 Then tempFrame = 9

                    If Timer(11) >= 4500 Then Timer(11) = 0

            End Select

            ' A positive CustomSize.X sets the frame width and height used for strip slicing;
            ' otherwise frames are 32x32.
            If MapAnimation(animIndex).Anim(Index).CustomSize.X > 0 Then
                spriteW = MapAnimation(animIndex).Anim(Index).CustomSize.X
                spriteH = MapAnimation(animIndex).Anim(Index).CustomSize.Y

            Else
                spriteW = 32
                spriteH = 32
            End If

            ' Transport animations use one texture per frame rather than a strip. Size holds the
            ' base texture number, and frames 1 to 3 add to it. For example, Size 40 at frame 2
            ' draws Tex_MapAnim(42), while frame 0 or frames above 3 draw 40.
            If tranportAnim > 0 Then
                spriteAnim = sizeAnim

                If tempFrame > 0 Then
                    If tempFrame <= 3 Then spriteAnim = spriteAnim + tempFrame
                Else
                    spriteAnim = sizeAnim
                End If

                ' Transport textures are always treated as 320x384, whatever their actual size.
                sizeW = 320
                sizeH = 384

                ' Draws the full 320x384 source scaled to 160x192 in translucent black, offset by
                ' (256, 288) from the main image, before the main image so it sits underneath.
                RenderTexture(Tex_MapAnim(spriteAnim), _
                              ConvertMapX(x) - xOffset + sizeW - 64, _
                              ConvertMapY(y) - yOffset + sizeH / 2 + 96, _
                              0, 0, _
                              sizeW / 2, sizeH / 2, _
                              sizeW, sizeH, ColorRGBA(0, 0, 0, 150), GameWindow, _
                              0, False, False, 0, False, Flip.Normal)

                ' The main transport image is drawn at full size with no source offset, because
                ' the frame was already chosen by texture number.
                RenderTexture(Tex_MapAnim(spriteAnim), _
                              ConvertMapX(x) - xOffset, _
                              ConvertMapY(y) - yOffset, _
                              0, 0, _
                              sizeW, sizeH, _
                              sizeW, sizeH, _
                              dfColor, GameWindow, _
                              0, False, False, 0, False, Flip.Normal)

            Else

                Dim offSet1 As Long

                ' Sprites 1, 2 and 16 are shifted left by ParallaxX so they move with the parallax
                ' scroll.
                If spriteAnim = 1 Or _
                    spriteAnim = 2 Or _
                    spriteAnim = 16 Then
                    offSet1 = ParallaxX
                Else
                    offSet1 = 0
                End If

                ' Custom positions are already screen coordinates, so they skip
                ' ConvertMapX/ConvertMapY.
                If Not IsNothing(CustomPosition) Then
                    ' The source x selects the frame from a horizontal strip. For example, frame 3
                    ' with 32-pixel frames reads from x = 96.
                    RenderTexture(Tex_MapAnim(spriteAnim), _
                                  x - xOffset - offSet1, _
                                  y - yOffset, _
                                  spriteW * tempFrame, 0, _
                                  spriteW, spriteH, _
                                  spriteW, spriteH, _
                                  dfColor, GameWindow, _
                                  0, False, False, 0, False, Flip.Normal)
                Else

                    RenderTexture(Tex_MapAnim(spriteAnim), _
                                  ConvertMapX(x) - xOffset - offSet1, _
                                  ConvertMapY(y) - yOffset, _
                                  spriteW * tempFrame, 0, _
                                  spriteW, spriteH, _
                                  spriteW, spriteH, _
                                  dfColor, GameWindow, _
                                  0, False, False, 0, False, Flip.Normal)
                End If

            End If

            ' While the map-animation editor is open with its checkbox ticked, each drawn
            ' animation is marked with a translucent green 32x32 box and its index, so it can be
            ' located.
            If frmEditor_MapAnimation.Visible = True Then
                If frmEditor_MapAnimation.chkMapAnimation.Checked = True Then

                    RenderTexture(Tex_White, _
                              ConvertMapX(x), ConvertMapY(y), _
                              0, 0, _
                              32, 32, 32, 32, ColorRGBA(0, 150, 0, 150), GameWindow, _
                              0, False, False, 0, False, Flip.Normal)
                    DrawFonte("#" & Index.ToString, dfColor, _
                                ConvertMapX(x) + 3, ConvertMapY(y) - 3, 0, GameWindow)

                End If
            End If

        Catch ex As NullReferenceException

        Catch ex As Exception
            ' Null references are ignored silently in the catch above; any other exception is
            ' passed to GetExceptionInfo.
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

#End Region

#Region "Fontes"

    ''' <summary>
    ''' Renders Message as bitmap glyphs, one RenderTexture call per character. Each glyph's x is
    ''' the running width of the preceding glyphs, taken from FontData(FontType).Font plus the
    ''' font's Separation. Leng limits how many characters are drawn, breakHeight is the vertical
    ''' step per line, and fontZoom scales glyph size and horizontal advance but not Y.
    ''' </summary>
    Public Sub DrawFonte(ByVal Message As String, _
                         ByVal Color As SFML.Graphics.Color, _
                         ByVal X As Integer, ByVal Y As Integer, _
                         Optional ByVal Leng As Long = 0, _
                         Optional ByVal target As SFML.Graphics.RenderWindow = Nothing, _
                         Optional ByVal isChat As Boolean = False, _
                         Optional ByVal FontType As Integer = 1, _
                         Optional ByVal breakHeight As Integer = 0, _
                         Optional ByVal jumpLine As Integer = 0, _
                         Optional ByVal fontZoom As Single = 1.0F, _
                         Optional ByVal render As SFML.Graphics.RenderWindow = Nothing, _
                         Optional ByVal requester As SFML.Graphics.RenderWindow = Nothing, _
                         Optional ByVal font As Integer = 0, _
                         Optional ByVal Ratio As Single = 0, _
                         Optional ByVal centered As Integer = 0)

        ' render and requester name the target window, font the FontType and Ratio the fontZoom.
        ' centered is taken as the dungeon window passes it; nothing here reads it.
        If target Is Nothing Then target = If(render, If(requester, GameWindow))
        If font > 0 Then FontType = font
        If Ratio > 0 Then fontZoom = Ratio

        Try

            Dim i As Long
            Dim otherLine As Integer = 1
            Dim contextM As Long
            Dim clRed As Integer
            Dim clGreen As Integer
            Dim clBlue As Integer
            Dim clA As Integer

            ' Empty or null messages draw nothing.
            If String.IsNullOrEmpty(Message) Then Exit Sub

            ' With a wrap width, the text is first broken by WrapText. Without one, line breaks
            ' are removed, so the text stays on one line.
            If jumpLine > 0 Then
                Message = WrapText(Message, FontType, jumpLine, Nothing)
            Else
                Message = Message.Replace(vbNewLine, "")
            End If

            ' Leng of zero means the whole message. A Leng larger than the message makes Mid
            ' return empty strings for the extra positions, which are skipped at draw time.
            If Leng = 0 Then Leng = Len(Message)

            ' Both arrays are used from index 1 to Leng; index 0 stays unused.
            Dim Text() As String
            ReDim Text(0 To CInt(Leng))

            Dim theWidths() As Long
            ReDim theWidths(0 To CInt(Leng))

            Dim numCopied As Long
            Dim tempWidth As Long

            ' An out-of-range FontType falls back to font 1 instead of failing.
            If FontType <= 0 Or FontType > GraphicFiles(28).Max Then FontType = 1

            Dim Sprite As Integer = FontData(FontType).Sprite
            ' Without a valid texture for the font there is nothing to draw, so the call returns
            ' quietly.
            If Sprite <= 0 Or Sprite > GraphicFiles(28).Max Then Exit Sub


            ' The font texture is a grid of 27 columns by 4 rows. For example, a 540x80 texture
            ' gives 20x20 cells.
            Dim cH As Long = Tex_Fonts(Sprite).Size.Y / 4
            Dim cW As Long = Tex_Fonts(Sprite).Size.X / 27
            Dim newHght As Integer
            Dim lineRemain As Integer

            ' Every glyph is moved 3 pixels left of the requested X.
            X -= 3

            For i = 1 To Leng
                Dim xxx As Boolean = False
                Dim numX = 0

                If i > Leng Then Exit For

                Text(CInt(i)) = Mid(Message, CInt(i), 1)

                ' A lone carriage return is widened to a full line break so the check below treats
                ' it as one.
                If Text(CInt(i)) = vbCr Then Text(CInt(i)) = vbNewLine

                ' Glyph widths in FontData are stored one slot above the glyph index, hence the
                ' +1.
                newHght = CInt(GetAlphabeth(Text(CInt(i))) + 1)

                ' numCopied is the running width of the current line, and theWidths(i) records it
                ' after character i.
                tempWidth = FontData(FontType).Font(newHght) + FontData(FontType).Separation
                numCopied = numCopied + tempWidth
                theWidths(CInt(i)) = numCopied

                ' A line break moves Y down by breakHeight and restarts the running width, so the
                ' next character begins again at X.
                If Text(i) = vbNewLine Then
                    Text(i) = Text(i)
                    Y = Y + breakHeight
                    numCopied = 0
                    theWidths(i) = CInt(0)
                Else

                    ' Large wrap widths also get word lookahead: the characters from i up to the
                    ' next space are measured, and Y steps down when the word would not fit.
                    If jumpLine > 990 Then

                        For ind1 As Long = i To Leng

                            Dim word As String = Mid(Message, CInt(ind1), 1)
                            If word = " " Then
                                ' The limit for line n is n*jumpLine, measured against the width
                                ' accumulated since the last hard line break. For example, with
                                ' jumpLine 1000 the first wrap happens at 1000 and the next at
                                ' 2000.
                                If Not numCopied + numX < (jumpLine * otherLine) Then
                                    otherLine = otherLine + 1
                                    contextM += jumpLine
                                    Y = Y + breakHeight
                                    lineRemain = CInt(jumpLine - ((jumpLine * otherLine) - numCopied))
                                    xxx = True
                                    Exit For
                                Else
                                    Exit For
                                End If
                            End If

                            Dim newHg2 As Integer = CInt(GetAlphabeth(word) + 1)
                            Dim tempWidth2 As Integer = CInt(FontData(FontType).Font(newHg2))
                            numX = numX + tempWidth2

                            ' The same limit is checked after each character of the word being
                            ' measured, so a word with no trailing space can still trigger a wrap.
                            If Not numCopied + numX < (jumpLine * otherLine) Then

                                If Text(i - 1) = " " And Text(CInt(i)) = "c" Then
                                    Text(i) = Text(i)
                                End If

                                otherLine = otherLine + 1
                                contextM += jumpLine
                                Y = Y + breakHeight
                                lineRemain = CInt(jumpLine - ((jumpLine * otherLine) - numCopied))

                                If Text(i - 1) = " " Then contextM = contextM + 5

                                Exit For

                            End If

                        Next

                    End If

                    ' Chat text stops drawing once the running width passes 260 pixels; the
                    ' remaining characters are dropped.
                    If isChat Then
                        If numCopied > 260 Then Exit For
                    End If

                    ' Empty positions (past the end of the message) are not drawn.
                    If Not Text(CInt(i)) = "" Or Text(CInt(i)) = " " Then

                        contextM = GetAlphabeth(Text(CInt(i)))
                        ' Subtracting this glyph's own width turns the running total into its left
                        ' edge. For example, with Separation 1 and widths 6 then 7, the glyphs
                        ' start at offsets 1 and 8.
                        theWidths(CInt(i)) -= FontData(FontType).Font(newHght)
                        ' Only the horizontal offset is zoomed; Y is used as given.
                        Dim sX As Integer = CInt(X + theWidths(CInt(i)) * fontZoom)

                        ' Indices 0 to 26 come from the second grid row. The source is cW by cH
                        ' and the destination is that size times fontZoom.
                        If contextM <= 26 Then
                            RenderTexture(Tex_Fonts(Sprite), _
                            sX, Y, _
                            cW * contextM, cH, _
                            CInt(cW * fontZoom), CInt(cH * fontZoom), _
                            cW, _
                            cH, _
                            Color, _
                            target, _
                            0, False, False, 0, False, Flip.Normal)

                        ElseIf contextM > 26 And contextM <= 53 Then
                            ' Indices 27 to 53 come from the top row. For example, index 30 reads
                            ' column 3 at y = 0.
                            RenderTexture(Tex_Fonts(Sprite), _
                            sX, Y, _
                            cW * (contextM - 27), 0, _
                            CInt(cW * fontZoom), CInt(cH * fontZoom), _
                            cW, _
                            cH, _
                            Color, _
                            target, _
                            0, False, False, 0, False, Flip.Normal)

                        ElseIf contextM > 53 And contextM <= 80 Then
                            ' Indices 54 to 80 come from the third row, with the column counted
                            ' from 54.
                            RenderTexture(Tex_Fonts(Sprite), _
                            sX, Y, _
                            cW * (contextM - 54), cH * 2, _
                            CInt(cW * fontZoom), CInt(cH * fontZoom), _
                            cW, _
                            cH, _
                            Color, _
                            target, _
                            0, False, False, 0, False, Flip.Normal)

                        ElseIf contextM > 80 Then
                            ' Indices 81 and up come from the bottom row, with the column counted
                            ' from 81.
                            RenderTexture(Tex_Fonts(Sprite), _
                            sX, Y, _
                            cW * (contextM - 81), cH * 3, _
                            CInt(cW * fontZoom), CInt(cH * fontZoom), _
                            cW, _
                            cH, _
                            Color, _
                            target, _
                            0, False, False, 0, False, Flip.Normal)

                        End If

                    End If

                End If

            Next

        Catch ex As NullReferenceException
            ' A null reference shows a message box; any other exception goes to GetExceptionInfo.
            MsgBox("NullReferenceException in DrawFonte")

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the character that a glyph index stands for. The index ranges line up with
    ''' DrawFonte's grid rows: 0 to 26, 27 to 53, 54 to 80, and 81 to 103, 27 entries per row except
    ''' the last, which has 23.
    ''' </summary>
    Public Function GetAlphabethName(ByVal Num As Integer) As String

        Select Case Num
            ' Lower-case letters fill the first range, with ñ at 14, so the letters after n are
            ' one higher than their alphabet position.
            Case 0 : GetAlphabethName = "a"
            Case 1 : GetAlphabethName = "b"
            Case 2 : GetAlphabethName = "c"
            Case 3 : GetAlphabethName = "d"
            Case 4 : GetAlphabethName = "e"
            Case 5 : GetAlphabethName = "f"
            Case 6 : GetAlphabethName = "g"
            Case 7 : GetAlphabethName = "h"
            Case 8 : GetAlphabethName = "i"
            Case 9 : GetAlphabethName = "j"
            Case 10 : GetAlphabethName = "k"
            Case 11 : GetAlphabethName = "l"
            Case 12 : GetAlphabethName = "m"
            Case 13 : GetAlphabethName = "n"
            Case 14 : GetAlphabethName = "ñ"
            Case 15 : GetAlphabethName = "o"
            Case 16 : GetAlphabethName = "p"
            Case 17 : GetAlphabethName = "q"
            Case 18 : GetAlphabethName = "r"
            Case 19 : GetAlphabethName = "s"
            Case 20 : GetAlphabethName = "t"
            Case 21 : GetAlphabethName = "u"
            Case 22 : GetAlphabethName = "v"
            Case 23 : GetAlphabethName = "w"
            Case 24 : GetAlphabethName = "x"
            Case 25 : GetAlphabethName = "y"
            Case 26 : GetAlphabethName = "z"

            ' Upper-case letters follow the same order 27 higher, with Ñ at 41.
            Case 27 : GetAlphabethName = "A"
            Case 28 : GetAlphabethName = "B"
            Case 29 : GetAlphabethName = "C"
            Case 30 : GetAlphabethName = "D"
            Case 31 : GetAlphabethName = "E"
            Case 32 : GetAlphabethName = "F"
            Case 33 : GetAlphabethName = "G"
            Case 34 : GetAlphabethName = "H"
            Case 35 : GetAlphabethName = "I"
            Case 36 : GetAlphabethName = "J"
            Case 37 : GetAlphabethName = "K"
            Case 38 : GetAlphabethName = "L"
            Case 39 : GetAlphabethName = "M"
            Case 40 : GetAlphabethName = "N"
            Case 41 : GetAlphabethName = "Ñ"
            Case 42 : GetAlphabethName = "O"
            Case 43 : GetAlphabethName = "P"
            Case 44 : GetAlphabethName = "Q"
            Case 45 : GetAlphabethName = "R"
            Case 46 : GetAlphabethName = "S"
            Case 47 : GetAlphabethName = "T"
            Case 48 : GetAlphabethName = "U"
            Case 49 : GetAlphabethName = "V"
            Case 50 : GetAlphabethName = "W"
            Case 51 : GetAlphabethName = "X"
            Case 52 : GetAlphabethName = "Y"
            Case 53 : GetAlphabethName = "Z"

            ' Digits 0 to 9 occupy 54 to 63, followed by punctuation up to 80, which ends the
            ' third grid row.
            Case 54 : GetAlphabethName = "0"
            Case 55 : GetAlphabethName = "1"
            Case 56 : GetAlphabethName = "2"
            Case 57 : GetAlphabethName = "3"
            Case 58 : GetAlphabethName = "4"
            Case 59 : GetAlphabethName = "5"
            Case 60 : GetAlphabethName = "6"
            Case 61 : GetAlphabethName = "7"
            Case 62 : GetAlphabethName = "8"
            Case 63 : GetAlphabethName = "9"
            Case 64 : GetAlphabethName = "!"
            Case 65 : GetAlphabethName = """"
            Case 66 : GetAlphabethName = "%"
            Case 67 : GetAlphabethName = "&"
            Case 68 : GetAlphabethName = "'"
            Case 69 : GetAlphabethName = "("
            Case 70 : GetAlphabethName = ")"
            Case 71 : GetAlphabethName = "*"
            Case 72 : GetAlphabethName = "+"
            Case 73 : GetAlphabethName = ","
            Case 74 : GetAlphabethName = "-"
            Case 75 : GetAlphabethName = "."
            Case 76 : GetAlphabethName = "/"
            Case 77 : GetAlphabethName = "="
            Case 78 : GetAlphabethName = "?"
            Case 79 : GetAlphabethName = ":"
            Case 80 : GetAlphabethName = ";"
            ' The fourth row starts here with inverted marks, then accented vowels at 83 to 92.
            Case 81 : GetAlphabethName = "¡"
            Case 82 : GetAlphabethName = "¿"

            Case 83 : GetAlphabethName = "á"
            Case 84 : GetAlphabethName = "é"
            Case 85 : GetAlphabethName = "í"
            Case 86 : GetAlphabethName = "ó"
            Case 87 : GetAlphabethName = "ú"
            Case 88 : GetAlphabethName = "Á"
            Case 89 : GetAlphabethName = "É"
            Case 90 : GetAlphabethName = "Í"
            Case 91 : GetAlphabethName = "Ó"
            Case 92 : GetAlphabethName = "Ú"

            Case 93 : GetAlphabethName = "["
            Case 94 : GetAlphabethName = "]"
            Case 95 : GetAlphabethName = "$"
            Case 96 : GetAlphabethName = "@"
            Case 97 : GetAlphabethName = "#"
            Case 98 : GetAlphabethName = "_"
            Case 99 : GetAlphabethName = "<"
            Case 100 : GetAlphabethName = ">"
            Case 101 : GetAlphabethName = "←"
            Case 102 : GetAlphabethName = "→"
            ' Index 103 returns the word "Blank" rather than a single character.
            Case 103 : GetAlphabethName = "Blank"

            ' Any index outside 0 to 103, including negatives, returns a single space.
            Case Else : GetAlphabethName = " "

        End Select

        GetAlphabethName = GetAlphabethName

        Return GetAlphabethName
    End Function

#End Region

End Module

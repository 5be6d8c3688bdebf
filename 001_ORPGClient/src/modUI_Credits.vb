''' <summary>
''' Builds, scrolls and draws a credits roll for the menu. CreateCredits fills the shared
''' CreditLines array through AddCredits, which centres each line and stacks it below the previous
''' one using CreditsY. CreditsLogic moves the lines up one pixel per call while the credits menu is
''' shown and not paused. DrawUI_Credits calls DrawCredits, which stops drawing a line at the same
''' cut-off where CreditsLogic stops moving it. Input_MenuCredits toggles CreditsPause, rebuilds the
''' list to restart the roll, or returns to the settings menu.
''' </summary>
Module modUI_Credits
#Region "Credits"
    ''' <summary>
    ''' One credits entry. Text wins over CTexture when drawing, and an entry with neither is a
    ''' blank spacer. X holds half the drawn width for centring, Y is the current screen row, and
    ''' Height is the gap left above the entry when it is stacked. A Slot above 0 picks a square
    ''' frame of CTexture whose width equals the texture height.
    ''' </summary>
    Structure CreditLinesRec
        Dim Text As String
        Dim Height As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim Slot As Integer
        Dim CTexture As SFML.Graphics.Texture
        Dim Color As SFML.Graphics.Color
    End Structure
    ''' <summary>
    ''' CreateCredits sizes this to MaxCreditLines + 1 slots, indexes 0 to 255. The draw and scroll
    ''' loops walk every slot, and unfilled slots hold no text or texture, so nothing is drawn for
    ''' them.
    ''' </summary>
    Public CreditLines() As CreditLinesRec
    Public MaxCreditLines As Byte = 255
    '
    Public CreditsCount As Integer
    ''' <summary>
    ''' Row of the last stacked entry after the first. A value of 0 means it has not been seeded
    ''' yet.
    ''' </summary>
    Public CreditsY As Integer
    ''' <summary>
    ''' While True, CreditsLogic leaves every Y unchanged.
    ''' </summary>
    Public CreditsPause As Boolean

    'Credits
    Dim StaffAldeRen As String = "Marco Tellan"
    Dim StaffIxlarix As String = "Tomas Velder"
    Dim StaffTalrefen As String = "Ramon Ostel"
    Dim StaffObleLor As String = "Carla Minet"
    Dim StaffFire As String = "Lina Dorval"
    Dim StaffLorvilor As String = "Hugo Mercer"
    Dim StaffPrideza As String = "Ivan Roldas"
    Dim StaffBrisanix As String = "Oscar Pelline"
    Dim StaffBrilazo As String = "Samuel Brevan"
    Dim StaffIxmelix As String = "Felix Andor"


    ''' <summary>
    ''' The lines are drawn first, so the window texture and close button drawn afterwards in the
    ''' zoomed view cover them. The Try swallows any exception, and SetGameView(False) runs after
    ''' the block, so the view is reset even when drawing fails.
    ''' </summary>
    Sub DrawUI_Credits(X As Integer, Y As Integer, Size As Vector2)
        Try
            ' Main
            Dim sX As Integer = X
            Dim sY As Integer = Y
            Dim nPic As Integer = GUIWindow(28).pic 'The texture window to draw

            'Draw Credits
            DrawCredits()

            'Screen Components
            SetGameView(True, ScreenZoom)
            RenderTexture(Tex_UI(nPic).graphic.texture, sX, sY, 0, 0, Tex_UI(nPic).graphic.texture.Size.X, Tex_UI(nPic).graphic.texture.Size.Y, Tex_UI(nPic).graphic.texture.Size.X, Tex_UI(nPic).graphic.texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            'Close Button
            DrawButtonByWindow(28, 50, 255)
        Catch ex As Exception
        End Try
        SetGameView(False, ScreenZoom)
    End Sub
    ''' <summary>
    ''' Darkens a 300-pixel column centred on the screen. Each line is then drawn at the screen
    ''' midpoint minus its half-width X. Lines whose Y is below -(Height + 25) are skipped.
    ''' </summary>
    Public Sub DrawCredits()
        Dim sX As Integer = ScreenWidth / 2
        Dim sY As Integer = 250, iHeight As Integer

        RenderTexture(Tex_White, ScreenWidth / 2 - 150, 0, 0, 0, 300, ScreenHeight, 300, ScreenHeight, ColorRGBA(0, 0, 0, 150), GameWindow, 0, False, False, 0, False, Flip.Normal)

        For i = 0 To MaxCreditLines
            Dim cl As CreditLinesRec = CreditLines(i)

            If Not cl.Y < -(cl.Height + 25) Then
                ' In VB an empty string compares equal to Nothing, so empty text falls through to
                ' the texture branch.
                If cl.Text <> Nothing Then
                    DrawFonte(cl.Text, cl.Color, sX - cl.X, cl.Y, 0, GameWindow, False, 2, 0, 0, 1.0F)
                ElseIf Not IsNothing(cl.CTexture) Then
                    ' For a framed texture the source is a square Size.Y wide starting at Size.Y *
                    ' Slot; otherwise the whole width is used. Example: a 250 x 25 texture with
                    ' Slot 5 reads x 125 to 150.
                    iHeight = IIf(cl.Slot > 0, cl.CTexture.Size.Y, cl.CTexture.Size.X)
                    RenderTexture(cl.CTexture, sX - cl.X, cl.Y, (IIf(cl.Slot > 0, cl.CTexture.Size.Y * cl.Slot, 0)), 0, iHeight, cl.CTexture.Size.Y, iHeight, cl.CTexture.Size.Y, cl.Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Appends at the next index, so CreateCredits must first set CreditsCount to -1 for the first
    ''' call to write slot 0. A String becomes text, a Texture becomes an image, and Nothing makes a
    ''' spacer. Any other type leaves the slot's fields unchanged. A 257th call indexes past the
    ''' array.
    ''' </summary>
    Public Sub AddCredits(Obj As Object, Optional ByVal CColor As SFML.Graphics.Color = Nothing, Optional Height As Integer = 25, Optional Slot As Integer = 0)
        CreditsCount += 1 'Add our credits count

        With CreditLines(CreditsCount)
            Dim TypeName As String

            If Not IsNothing(Obj) Then
                TypeName = Trim(Obj.GetType().Name)
                Select Case (TypeName)
                    Case GetType(String).Name
                        .Text = CStr(Obj)
                        .CTexture = Nothing
                    Case GetType(SFML.Graphics.Texture).Name
                        .Text = Nothing
                        .CTexture = CType(Obj, SFML.Graphics.Texture)
                    Case Else
                End Select
            Else
                .Text = Nothing
                .CTexture = Nothing
            End If

            ' An omitted CColor has alpha 0, which selects dfColor.
            .Color = IIf(CColor.A > 0, CColor, dfColor)
            .Height = Height
            .Slot = Slot

            'Calculate my CreditLinesRec.X -- The X axis
            If .Text <> Nothing Then
                ' For a framed texture, half the frame width is half the texture height.
                .X = GetFontWidth(.Text, 2) / 2
            ElseIf Not IsNothing(.CTexture) Then
                If .Slot > 0 Then
                    .X = .CTexture.Size.Y / 2
                Else
                    .X = .CTexture.Size.X / 2
                End If
            End If

            'Calculate my CreditLinesRec.Y -- for Y axis
            If .Y <= 0 Then
                'First Line
                If CreditsCount = 0 Then
                    ' The first entry sits Height above the screen bottom. CreditsY stays 0, so
                    ' the next entry seeds it.
                    .Y = ScreenHeight - .Height
                Else
                    If CreditsY = 0 Then
                        ' Seeding with ScreenHeight minus this entry's Height puts the second
                        ' entry at exactly ScreenHeight after the addition below.
                        CreditsY = ScreenHeight - .Height
                    End If

                    ' Each later entry sits its own Height below the previous one. Example with
                    ' ScreenHeight 600: heights 30, 65, 85 and 25 give Y values 570, 600, 685 and
                    ' 710.
                    CreditsY = CreditsY + .Height
                    .Y = CreditsY
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' ReDim without Preserve clears every slot, so each Y returns to 0 and AddCredits recomputes
    ''' it. Because of this, calling CreateCredits again restarts the roll. The order of the calls
    ''' is the top-to-bottom order on screen.
    ''' </summary>
    Public Sub CreateCredits()
        Dim cColor As SFML.Graphics.Color

        cColor = ColorRGBA(180, 180, 180, 255)

        ReDim CreditLines(MaxCreditLines)

        CreditsCount = -1
        CreditsY = 0

        AddCredits("Developed By", cColor, 30)
        AddCredits(Tex_UI(97).graphic.texture, dfColor, 65, 0)
        ' A Nothing entry only adds vertical space of the given Height.
        AddCredits(Nothing, dfColor, 85)

        ' Tex_UI(10) is read as a strip of square frames; each section uses a different Slot,
        ' followed by a 20-pixel spacer.
        AddCredits(Tex_UI(10).graphic.texture, dfColor, 25, 5)
        AddCredits(Nothing, dfColor, 20)

        'GAME DESIGN
        AddCredits("Game Design", cColor)
        AddCredits(StaffAldeRen)
        AddCredits(StaffIxlarix)
        AddCredits(StaffIxmelix)
        AddCredits(Nothing)

        AddCredits(Tex_UI(10).graphic.texture, dfColor, 25, 8)
        AddCredits(Nothing, dfColor, 20)

        'GAME ART
        AddCredits("GAME ART", getColor.SkyBlue)
        AddCredits("Art Directors", cColor)
        AddCredits(StaffIxlarix)
        AddCredits(StaffAldeRen)
        AddCredits(Nothing)
        AddCredits("Artwork", cColor)
        AddCredits(StaffIxlarix)
        AddCredits(StaffBrilazo)
        AddCredits(StaffTalrefen)
        AddCredits("Mateo Ribas")
        AddCredits(Nothing)
        AddCredits("Additional Art", cColor)
        AddCredits(StaffObleLor)
        AddCredits(StaffAldeRen)
        AddCredits(Nothing)

        AddCredits(Tex_UI(10).graphic.texture, dfColor, 25, 7)
        AddCredits(Nothing, dfColor, 20)

        'GRAPHIC DESIGN
        AddCredits("GRAPHIC DESIGN", getColor.SkyBlue)
        AddCredits("Lead Graphic Designer", cColor)
        AddCredits(StaffObleLor)
        AddCredits(Nothing)
        AddCredits("Graphic Design", cColor)
        AddCredits(StaffObleLor)
        AddCredits(StaffIxlarix)
        AddCredits(Nothing)
        AddCredits("UI Design", cColor)
        AddCredits(StaffObleLor)
        AddCredits(StaffIxlarix)
        AddCredits(StaffAldeRen)
        AddCredits(Nothing)


        AddCredits(Tex_UI(10).graphic.texture, dfColor, 25, 3)
        AddCredits(Nothing, dfColor, 20)

        'SOUND
        AddCredits("SOUND", getColor.SkyBlue)
        AddCredits("Lead Composer", cColor)
        AddCredits(StaffLorvilor)
        AddCredits(Nothing)
        AddCredits("Sound Designer", cColor)
        AddCredits(StaffAldeRen)
        AddCredits(Nothing)

        AddCredits(Tex_UI(10).graphic.texture, dfColor, 25, 2)
        AddCredits(Nothing, dfColor, 20)

        'PROGRAMMING
        AddCredits("PROGRAMMING", getColor.SkyBlue)
        AddCredits("Lead Programmer", cColor)
        AddCredits(StaffAldeRen)
        AddCredits(Nothing)
        AddCredits("Programming", cColor)
        AddCredits(StaffAldeRen)
        AddCredits(StaffIxmelix)
        AddCredits(StaffPrideza)
        AddCredits(StaffFire)
        AddCredits(Nothing)

        AddCredits(Tex_UI(10).graphic.texture, dfColor, 25, 4)
        AddCredits(Nothing, dfColor, 20)

        'TRANSLATION
        AddCredits("TRANSLATION", getColor.SkyBlue)
        AddCredits("Lead Translator", cColor)
        AddCredits(StaffBrisanix)
        AddCredits(Nothing)
        AddCredits("English Translation", cColor)
        AddCredits(StaffBrisanix)
        AddCredits(StaffAldeRen)
        AddCredits(StaffTalrefen)
        AddCredits(Nothing)
        AddCredits("Spanish Translation", cColor)
        AddCredits(StaffAldeRen)
        AddCredits(StaffIxlarix)
        AddCredits(Nothing)

        AddCredits(Tex_UI(10).graphic.texture, dfColor, 25, 6)
        AddCredits(Nothing, dfColor, 20)

        'WEB DEV
        AddCredits("WEB DEVELOPMENT", getColor.SkyBlue)
        AddCredits("Lead Web Developer", cColor)
        AddCredits(StaffFire)
        AddCredits(Nothing)
        AddCredits("Web Developers", cColor)
        AddCredits(StaffFire)
        AddCredits(StaffBrisanix)
        AddCredits(StaffAldeRen)
        AddCredits(StaffPrideza)
        AddCredits(StaffIxmelix)
        AddCredits(Nothing)
        AddCredits("Database Admin", cColor)
        AddCredits(StaffPrideza)
        AddCredits(StaffFire)
        AddCredits(Nothing)


        AddCredits("Engine Tools", getColor.SkyBlue)
        AddCredits("Orion .Net")
        AddCredits("SFML.Net")
        AddCredits("irrKlang.Net")
        AddCredits(Nothing)

        AddCredits("Collaborators", getColor.SkyBlue)
        AddCredits("Clara Fonseca")
        AddCredits("Enzo Caldera")
        AddCredits("pixelNova")
        AddCredits("Quillon")
        AddCredits(Nothing)

        AddCredits("Storiers", getColor.SkyBlue)
        AddCredits("Zephyr")
        AddCredits("Arlo")
        AddCredits("Nessa")
        AddCredits("Tobin")
        AddCredits("Youtube")
        AddCredits("Morvane")
        AddCredits(Nothing)

        AddCredits("Special Thanks", getColor.SkyBlue)
        AddCredits("Grimwald")
        AddCredits("Tessaro")
        AddCredits("Ana Solvet")
        AddCredits("Rafael Quintar")
        AddCredits("Jorge Albin")
        AddCredits("QuietHeron")
        AddCredits("Mario Estany")
        AddCredits("Tessaro")
        AddCredits("Valdrik")
        AddCredits("Ernesto Palau") '[Older people who can no longer contribute to the project, they deserve all your gratitude.]
        AddCredits(Nothing)


    End Sub

    ''' <summary>
    ''' A line stops moving once its Y drops below -(Height + 25). Unfilled slots, with Y and Height
    ''' both 0, move until they pass -25.
    ''' </summary>
    Public Sub CreditsLogic()
        'Move Credits Logic
        If MenuGUIs = RenderState.Credits Then
            If Not CreditsPause Then
                For i As Integer = 0 To MaxCreditLines
                    If Not CreditLines(i).Y < -(CreditLines(i).Height + 25) Then
                        CreditLines(i).Y -= 1
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' mouseHandle 1 with the left button marks the button as pressed (state 2). mouseHandle 2 acts
    ''' only on a button still in state 2, so an action needs both a press and a release.
    ''' </summary>
    Public Sub Input_MenuCredits(ByVal buttonNum As Integer, ByVal mouseButton As Byte, ByVal mouseHandle As Byte)
        Select Case mouseHandle 'Set the button state
            Case 1
                If mouseButton = 1 Then
                    Buttons(buttonNum).state = 2
                Else

                End If

            Case 2
                If Buttons(buttonNum).state = 2 Then
                    If mouseButton = 1 Then
                        Select Case buttonNum
                            Case 158 'Pause
                                CreditsPause = Not CreditsPause
                                Exit Sub

                            Case 159
                                CreateCredits()

                            Case 162 'Close
                                MenuGUIs = RenderState.Settings
                                Exit Sub
                        End Select

                    End If

                End If
        End Select

    End Sub
#End Region
End Module

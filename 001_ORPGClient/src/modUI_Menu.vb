' Handles the pre-game menu screens. It draws the character-creation preview and class stat bars,
' checks the registration form, and shows a blocking notice. Input_Menu is the entry point for
' menu clicks. While GameNotify.Text is set, Input_Menu only lets the notice's box dismiss it.
' Otherwise it hit-tests the active screen's buttons, found through IsInMenu and clsMenuUI, and
' hands each hit to that screen's module according to MenuGUIs. CreateGameNotify and CanRegister
' share the GameNotify state.
Imports SFML.Graphics

Module modUI_Menu
    Public TermsOfServiceColor As Color = ColorRGBA(0, 0, 0)

    ''' <summary>
    ''' Draws three poses of the character being created. The class, sprite and hair choices are
    ''' checked first, so bad selections draw nothing.
    ''' </summary>
    Public Sub NewCharacterDrawSprite(X As Integer, Y As Integer)
        If InGame Then Exit Sub

        ' Check sprite selected is appropiate
        If createChar.ClassSelect < 0 Or createChar.ClassSelect > Max_Classes Then Exit Sub
        If NotValid(createChar.SpriteSelect, GraphicFiles(2).Max) Then Exit Sub
        If createChar.HairSelect = 0 Then Exit Sub
        If IsNothing(createChar.Hair) Then Exit Sub

        Dim spriteNum As Integer, i As Integer, HairNum As Integer, hairCol As Color
        ' Any failed lookup here, such as a tint, hair or sprite index past the end of its array,
        ' ends the preview without drawing.
        Try
            hairCol = Classes(createChar.ClassSelect).HairTint(createChar.HairTintSelect).Color
            Select Case createChar.SexSelect
                Case 0
                    HairNum = createChar.Hair(createChar.HairSelect).Male
                    spriteNum = Classes(createChar.ClassSelect).Sprite(createChar.SpriteSelect).Male
                Case 1
                    HairNum = createChar.Hair(createChar.HairSelect).Female
                    spriteNum = Classes(createChar.ClassSelect).Sprite(createChar.SpriteSelect).Female
            End Select

        Catch
            Exit Sub ' Nulled index, dont draw.
        End Try

        If NotValid(spriteNum, GraphicFiles(2).Max) Then Exit Sub

        ' Poses 0 to 2 are drawn side by side. DrawNewChar chooses the column for each pose.
        For i = 0 To 2
            DrawNewChar(New Vector2(X, Y), createChar.ClassSelect, spriteNum, HairNum, hairCol, i)

        Next

    End Sub

    ''' <summary>
    ''' Draws four green stat bars for a class. Each bar has 1 to 4 segments, and classes 1 to 4 set
    ''' their own lengths. Any other class gets one segment per bar.
    ''' </summary>
    Public Sub drawClassBars(pClass As Integer, X As Integer, Y As Integer)
        Dim statBar(3) As Byte
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim x1 As Integer

        For x1 = 0 To UBound(statBar)
            statBar(x1) = 1
        Next

        ' X and Y are reused below as loop counters, so their original values are kept in X2 and
        ' Y2 first.
        X2 = X
        Y2 = Y

        Select Case pClass
            Case 1
                statBar(0) = 4
                statBar(1) = 2
            Case 3
                statBar(0) = 2
                statBar(2) = 4
            Case 2
                statBar(3) = 3
                statBar(1) = 3
            Case 4
                statBar(0) = 2
                statBar(1) = 3
                statBar(3) = 2
        End Select

        ' X is the stat row (1 to 4) and Y the segment (1 to 4). Every value in statBar is at
        ' least 1, so a stat of n draws segments 1 to n.
        For X = 1 To 4
            For Y = 1 To 4
                ' Draw bars
                If Y = 1 Or (statBar(X - 1) > 1 And Y <= statBar(X - 1)) Then
                    ' Segment Y starts at X2 + 84 + 36·Y and row X at Y2 + 420 + 15·X. For
                    ' example, class 1's first stat has 4 segments starting at x offsets 120, 156,
                    ' 192 and 228, on the row at y offset 435.
                    RenderTexture(Tex_White, X2 + 84 + (Y * 36), Y2 + 420 + (X * 15), 0, 0, 35, 5, 32, 32, ColorRGBA(0, 225, 0), GameWindow)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws one standing frame of the preview in layers: body, head, hair, then two paper-doll
    ''' overlays, with each later layer on top. pos.Y is not used, and every pose is drawn at y 178.
    ''' </summary>
    Private Sub DrawNewChar(pos As Vector2, Classes As Byte, Sprite As UShort, HairNum As UShort, HairTint As Color, Anim As UShort)
        Dim SpriteLeft As Integer
        Dim spriteY As Integer

        Dim l = pos.X + 43
        Dim t = pos.Y

        spriteY = 178

        Dim spritetop As Byte

        ' Pose 1 is placed in the left slot, pose 0 in the middle slot (69 pixels right) and pose
        ' 2 in the right slot (138 pixels right).
        Select Case Anim
            Case 0
                spritetop = 1
                SpriteLeft = l + 69 * spritetop
            Case 1
                spritetop = 0
                SpriteLeft = l + 69 * spritetop
            Case 2
                spritetop = 2
                SpriteLeft = l + 69 * spritetop
        End Select


        l = SpriteLeft

        ' Set dimensions and location of drawing (png)
        If HairNum < 1 Or HairNum > GraphicFiles(6).Max Then Exit Sub
        If Sprite < 1 Or Sprite > GraphicFiles(2).Max Then Exit Sub

        ' The body sheet is divided into 21 columns and 4 rows. The frame is column 0 and row
        ' Anim. For example, on a 672×256 sheet the frame is 32×64, and Anim 2 starts at y 128.
        Dim srcRec = New Rectangle(CInt(0 * (Tex_Player(Sprite).body.Size.X / 21)), CInt(Anim * (Tex_Player(Sprite).body.Size.Y / 4)), CInt(Tex_Player(Sprite).body.Size.X / 21), CInt(Tex_Player(Sprite).body.Size.Y / 4))

        ' The body takes the hair tint unless the class is 1 or 3, in which case it is drawn with
        ' dfColor.
        RenderTexture(Tex_Player(Sprite).body, l, spriteY, srcRec.X, srcRec.Y, srcRec.Width, srcRec.Height, srcRec.Width, srcRec.Height, IIf(Classes <> 1 And Classes <> 3, HairTint, dfColor), GameWindow)

        ' Draw player sprite
        RenderTexture(Tex_Player(Sprite).head, l, spriteY, srcRec.X, srcRec.Y, srcRec.Width, srcRec.Height, srcRec.Width, srcRec.Height, dfColor, GameWindow)


        Dim drawHair As CharacterSprite = New CharacterSprite
        ' The hair is placed with the same frame size, screen position and source offset as the
        ' body, so it lines up with that frame.
        drawHair.DrawHair(HairNum, GetPlayerRaceByClass(createChar.ClassSelect), drawHair.GetCharacterPos(New Vector2(srcRec.Width, srcRec.Height), New Vector2(l, spriteY), New Vector2(srcRec.X, srcRec.Y)), HairTint, True)
        drawHair = Nothing

        RenderTexture(PaperDollGFX(3), l, spriteY, srcRec.X, srcRec.Y, srcRec.Width, srcRec.Height, srcRec.Width, srcRec.Height, dfColor, GameWindow)

        RenderTexture(PaperDollGFX(2), l, spriteY, srcRec.X, srcRec.Y, srcRec.Width, srcRec.Height, srcRec.Width, srcRec.Height, dfColor, GameWindow)

    End Sub

    ''' <summary>
    ''' Shows a menu notice and plays the error sound. Repeating the same text does nothing, so a
    ''' caller that runs every frame does not replay the sound. Waiting makes the notice impossible
    ''' to dismiss in Input_Menu.
    ''' </summary>
    Public Sub CreateGameNotify(Message As String, Optional Waiting As Boolean = False)
        If GameNotify.Text = Message Then Exit Sub
        GameNotify.Text = Message
        GameNotify.Waiting = Waiting
        PlaySound("error_1.wav")
    End Sub

    ''' <summary>
    ''' Checks the registration form in a fixed order and stops at the first failure, which posts
    ''' its own notice. Slots 1 to 5 of RegisterStr hold the username, e-mail, password, retyped
    ''' password and captcha code.
    ''' </summary>
    Public Function CanRegister() As Boolean
        Dim Username As String = RegisterStr(1)
        Dim Password As String = RegisterStr(3)
        Dim RetypePassword As String = RegisterStr(4)
        Dim Email As String = RegisterStr(2)
        Dim Code As String = RegisterStr(5)

        ' Only the first four fields are checked for emptiness. The code field is checked by the
        ' captcha comparison below.
        For i = 1 To 4
            If String.IsNullOrEmpty(RegisterStr(i)) Then
                CreateGameNotify(GetText(559))
                Return False
            End If
        Next

        If Password <> RetypePassword Then
            CreateGameNotify(GetText(561))
            Return False
        End If

        ' No notice is posted here when IsUserLegal rejects the input.
        If Not IsUserLegal(Username, Password) Then Return False

        ' InStr returns 0 when the text is not found, so both "." and "@" must appear somewhere in
        ' the e-mail.
        If InStr(Email, ".") = 0 Or InStr(Email, "@") <= 0 Then
            CreateGameNotify(GetText(562))
            Return False
        End If

        If Len(Email) > 50 Then
            CreateGameNotify(GetText(431, {IIf(GetClientLanguage() = MyLanguage.EN, "e-mail", "correo"), CStr(50)}))
            Return False
        End If

        ' The typed code is compared as entered against the upper-cased captcha. A wrong code also
        ' replaces the captcha, so each failed attempt gets a new one.
        If Code <> Captcha.ToUpper() Then
            CreateGameNotify(GetText(560))

            Captcha = CreateCaptcha()
            Return False
        End If

        If TermsOfServiceBool = False Then
            CreateGameNotify(GetText(429))
            Return False
        End If

        Return True
    End Function

''' <summary>
''' Gives the button list of the active menu screen through buttonList. It returns False for the
''' quest dialogue, and also when the screen has no list, in which case buttonList comes back as
''' Nothing.
''' </summary>
Function IsInMenu(ByVal Handle As Byte, ByRef buttonList As Integer()) As Boolean
    Dim Menu As UIEnum = New clsMenuUI(MenuGUIs).GetNum
    If Menu = UIEnum.GUI_QUESTDIALOGUE Then Return False
    ' Check if we clicked any buttons in the window
    buttonList = New clsMenuUI(MenuGUIs).GetButtonList
    Return Not IsNothing(buttonList)
End Function

''' <summary>
''' Routes a menu click. Handle 1 plays the click sound. Any other Handle clears clicked-button
''' state after the scan. Exceptions are passed to GetExceptionInfo.
''' </summary>
Public Sub Input_Menu(myButton As Byte, Handle As Byte)
    Try
        Dim i As Integer
        Dim Pos As Vector2
        Dim tmpButtonList() As Integer = Nothing

        ' Apply button response, if pressed
    If Not String.IsNullOrEmpty(GameNotify.Text) Then
            ' While a notice is shown, every other menu input is blocked. Only a click inside the
            ' 44×24 box, 128 pixels right of and below screen position 11, is checked.
            If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(CInt(getScreenPositionX(11) + 128), CInt(getScreenPositionY(11) + 128)), New Vector2(44, 24)) Then
                ' A waiting notice stays until code elsewhere clears it.
                If Not GameNotify.Waiting Then
                    GameNotify.Text = ""
                    ' A pending character deletion is carried out (MenuState 6) only when the
                    ' answer was "Yes". The pending flag is cleared either way.
                    If IsDelChar Then
                        If delCharDialog = "Yes" Then MenuState(6)

                        IsDelChar = False
                    End If
                End If
            End If
        Exit Sub
    End If

    ' Every button of the screen is tested, and the loop does not stop at the first hit.
    If IsInMenu(Handle, tmpButtonList) Then
        For i = 0 To UBound(tmpButtonList)
            Dim buttonNum As Integer = tmpButtonList(i)

            Pos = New clsMenuUI(MenuGUIs).GetPos(buttonNum)
            ' The hit box is the button's size scaled by ScreenZoom, placed at the position
            ' clsMenuUI gives for that button.
            If IsTriggerBox(New Vector2(GlobalX, GlobalY), Pos, New Vector2(CInt(Buttons(buttonNum).Width * ScreenZoom), CInt(Buttons(buttonNum).Height * ScreenZoom))) Then

                ' MenuGUIs picks which screen module handles the hit. That module receives the
                ' button number, the mouse button and the Handle.
                Select Case MenuGUIs
                    Case 9
                        modUI_Login.Input_MenuLogin(buttonNum, myButton, Handle)
                    Case 17
                        modUI_Account.Input_MenuAccount(buttonNum, myButton, Handle)
                    Case 0
                        modUI_Register.Input_MenuRegister(buttonNum, myButton, Handle)
                    Case 14
                        modUI_Credits.Input_MenuCredits(buttonNum, myButton, Handle)
                    Case 13
                        modUI_Settings.Input_MenuSettings(buttonNum, myButton, Handle)
                    Case 10
                        modUI_Characters.Input_MenuCharacters(buttonNum, myButton, Handle)
                    Case 4
                        modUI_CreateCharacter.Input_MenuCreateCharacter(buttonNum, myButton, Handle)
                    Case 15
                        modUI_ChangePassword.Input_MenuChangePassword(buttonNum, myButton, Handle)
                    Case 18
                        modUI_ResetPassword.Input_MenuResetPassword(buttonNum, myButton, Handle)
                    Case 19
                        modUI_GetUsername.Input_MenuGetUsername(buttonNum, myButton, Handle)
                    ' These screens have no click handling here. A hit on them still plays the
                    ' click sound when Handle is 1.
                    Case 5
                    Case 6
                    Case 7
                    Case 8
                    Case 11
                    Case 12
                    Case 16

                End Select

                If Handle = 1 Then PlaySound("ui_3.wav")
            End If
        Next

        If Not Handle = 1 Then ResetClickedButtons()
    End If

    Catch ex As Exception
        GetExceptionInfo(ex, "")
    End Try
End Sub

End Module

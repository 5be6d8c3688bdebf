' Hosts the game's main window and turns WinForms mouse, keyboard, wheel, resize and timer events
' from the form and its picscreen surface into calls on shared game state and on the UI, login and
' map-editor routines. MenuGUIs decides which path a handler takes: 11 means in game, and other
' values are pre-game menu screens. Which GUIWindow is visible also decides it. Mouse moves first
' refresh GlobalX/GlobalY and the tile under the cursor (CurX/CurY), so the click, wheel and
' button hit tests that follow read those shared coordinates. Presses are paired with releases
' through HandleKeyDown/HandleKeyUp and HandleMouseDown/HandleMouseUp, and a timer watches the
' connection so it can ping or reconnect.
Imports SFML.Graphics
Imports ORPGClient.UI
Imports System.Text
Imports System.Globalization


Public Class frmMainGame
    ''' <summary>
    ''' Maps a WinForms mouse button to the byte code used by HandleMouseDown, HandleMouseUp,
    ''' HandleDoubleClick and Input_Menu: left is 1, right is 2, and every other button is 0.
    ''' </summary>
    Public Function GetMouseButton(ByVal mouseButton As MouseButtons) As Byte
        Select Case mouseButton
            Case MouseButtons.Right : Return 2
            Case MouseButtons.Left : Return 1

            Case Else : Return 0
        End Select
    End Function

    Private Sub picscreen_DoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picscreen.DoubleClick
        ' Only left and right double clicks are passed on, so the handler never receives code 0
        ' from here.
        If (e.Button = MouseButtons.Left) Or (e.Button = MouseButtons.Right) Then HandleDoubleClick(GetMouseButton(e.Button))
    End Sub

    Private Sub picscreen_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picscreen.MouseDown
        ' Focus is pulled back to the form on every press so the form-level key handlers keep
        ' receiving keystrokes after the surface is clicked.
        Me.Focus()

        'Is changing map?
        If MontoAtenuar > 175 Then Exit Sub

        'Is in some menu?
        Select Case MenuGUIs
            ' In game, the middle and extra buttons are routed as keys, left and right become
            ' mouse-down codes, and a right click can also trigger an admin warp.
            Case 11 'In game - Way to show its buttons and windows.
                'Auto-run use by mouse
                If e.Button = MouseButtons.Middle Or e.Button = MouseButtons.XButton1 Or e.Button = MouseButtons.XButton2 Then
                    ' The button's numeric value is reinterpreted as a Keys value, so these
                    ' buttons go through the same key handler as the keyboard and can match
                    ' hotkeys stored with that value. picscreen_MouseUp releases them the same way
                    ' through HandleKeyUp.
                    HandleKeyDown(CType(e.Button, Keys))
                    ' A middle click while ClickOnGUI is 5 also sends Input_Inventory(3, 1). Exit
                    ' Sub then skips the map editor and the normal mouse-down path for these
                    ' buttons.
                    If ClickOnGUI = 5 And e.Button = MouseButtons.Middle Then modUI_Inventory.Input_Inventory(3, 1)
                    Exit Sub
                End If

                'Was placing or deleting a tile in map editor?
                If InMapEditor Then
                    ' The final False tells the editor this is the initial press;
                    ' picscreen_MouseMove calls it with True while a button is held down.
                    MapEditorMouseDown((CType(e.Button, MouseButtons)), e.X, e.Y, False)
                End If

                'Is clicked on window?
                IsMouseClicked = e.Button = MouseButtons.Left

                'mouse down
                mouseState2 = 1

                ' Receives 1 for left, 2 for right and 0 for any other button that reaches this
                ' point.
                HandleMouseDown(GetMouseButton(e.Button))

                'Is moving on map?
                If e.Button = MouseButtons.Right Then
                    'Shift + Right Click = Warp admins to map and position
                    If ShiftDown And Not GettingMap Then
                        ' CurX/CurY are the tile under the cursor as last computed by
                        ' picscreen_MouseMove. The warp needs Shift held, no map being fetched, a
                        ' valid map point and an access level of at least 4.
                        If IsValidMapPoint(CurX, CurY) Then
                            If GetPlayerAccess(MyIndex) >= 4 Then
                                AdminWarp(CurX, CurY)
                            End If
                        End If
                    End If
                End If

            ' Any MenuGUIs value other than 11 is treated as a pre-game menu. Only the left button
            ' is forwarded, with action 1 for press; picscreen_MouseUp sends action 2 for release.
            Case Else 'In menu? Uses GUIs instead GUIWindows.
                'Runs Menus mouse down
                mouseState2 = 1

                IsMouseClicked = e.Button = MouseButtons.Left

                'Left click = Down
                If (e.Button = MouseButtons.Left) Then Input_Menu(GetMouseButton(e.Button), 1)

        End Select
    End Sub

    Private Sub picscreen_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picscreen.MouseUp
        Me.Focus()

        ' The pressed state is cleared before the MenuGUIs branch so it resets even for buttons
        ' the branches ignore.
        mouseState2 = 0

        'Is clicked on window?
        If IsMouseClicked Then IsMouseClicked = False

        Select Case MenuGUIs
            Case 11 'In game
                ' Left and right are sent as the fixed codes 1 and 2, which match the values
                ' GetMouseButton gave at press time.
                If e.Button = MouseButtons.Left Then
                    HandleMouseUp(1)
                ElseIf e.Button = MouseButtons.Right Then
                    HandleMouseUp(2)
                ElseIf e.Button = MouseButtons.Middle Or e.Button = MouseButtons.XButton1 Or e.Button = MouseButtons.XButton2 Then
                    ' Matches the key-down sent by picscreen_MouseDown for the middle and extra
                    ' buttons, so hotkeys held by mouse are released.
                    HandleKeyUp(CType(e.Button, Keys))
                End If

            Case Else 'Menu
                'Left click = up
                If (e.Button = MouseButtons.Left) Then Input_Menu(1, 2)
        End Select
    End Sub

    Private Sub picscreen_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picscreen.Paint
    End Sub

    Private Sub frmMainGame_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        'Destroy game
        If GameDestroyed = False Then Call DestroyGame()
    End Sub

    Private Sub frmMainGame_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            ' Me.Focus is called here, not just read, and it returns whether the form could take
            ' focus. Keystrokes are dropped when it cannot.
            If Not Me.Focus Then Exit Sub

            Dim MyKey As Boolean = True

            '''''''''''''''''''
            'Ignore Menu Keys
            '''''''''''''''''''
            If e.KeyData = Keys.Alt + e.KeyCode Then
                Select Case e.KeyCode
                    Case Keys.Return 'Enter - Full screen on/off
                        TurnSettings("FullScreen", Not FullScreen)
                    Case Keys.D1, Keys.D2, Keys.D3, Keys.D4, Keys.D5 'Necesario para la llamada funcion de MsgBoxes
                        ' Keys.D1 has value 49, so Alt+1 through Alt+5 set MoveChat to 0 through
                        ' 4, and only while the chat is open.
                        If OnChat Then MoveChat = CByte(Int(e.KeyCode) - 49)
                    Case Keys.F1 'Debug - Show/hide
                        Options.Debug = Not Options.Debug
                    Case Keys.F2 'Mapa Mundial - Supervisor
                        ' The world map toggle needs an access level of exactly 4, whereas the
                        ' admin warp on right click accepts 4 or more.
                        If GetPlayerAccess(MyIndex) = 4 Then showAdminWorldMap = Not showAdminWorldMap
                    Case Keys.F4 'Closes the program
                        DestroyGame()
                    Case Else
                        MyKey = False
                        ' Alt+Tab leaves before HandleKeyDown. Every other key, including the Alt
                        ' and Ctrl combinations handled above, still reaches HandleKeyDown below.
                        If e.KeyCode = Keys.Tab Then Exit Sub ' Stops the Tab Function
                End Select
            End If

            ' Same sole-modifier test as for Alt: only Ctrl+V without Shift or Alt pastes.
            If e.KeyData = Keys.Control + e.KeyCode Then
                Select Case e.KeyCode
                    Case Keys.V 'Paste
                        PasteText()
                    Case Else
                        MyKey = False
                End Select
            End If

            ' Marks F10 so no KeyPress event follows for it; the key is still passed to
            ' HandleKeyDown.
            If e.KeyCode = Keys.F10 Then e.SuppressKeyPress = True

            HandleKeyDown(e.KeyCode)

        Catch ex As Exception
            ' Any exception while handling a key is logged through GetExceptionInfo and swallowed,
            ' so one bad key does not close the form.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub frmMainGame_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Not Me.Focus Then Exit Sub

        ' KeyPress handles typed characters, whereas KeyDown handles commands. Each MenuGUIs
        ' screen has its own text fields, length limits and a CanPut... flag. Clearing that flag
        ' after a character is accepted means the next character waits until the flag is set
        ' again.
        Select Case MenuGUIs
            Case 9
                If CanPutID And idOn Then
                    ' On the login screen, idOn chooses between the user name, which takes up to
                    ' 12 characters, and the password, which takes up to 18. Special characters
                    ' are refused in both.
                    If Len(idDialogue) < 12 And CheckSpecialChar(e.KeyChar) = False Then idDialogue = idDialogue + e.KeyChar
                    CanPutID = False
                ElseIf CanPutPW And Not idOn Then
                    If Len(passCorrect) < 18 And CheckSpecialChar(e.KeyChar) = False Then passCorrect = passCorrect + e.KeyChar
                    CanPutPW = False
                End If
            Case 4
                If CanPutCR Then
                    If CheckSpecialChar(e.KeyChar) = False Then
                        ' On character creation the name takes up to 12 characters. The flag is
                        ' cleared only when the character was not special, so a refused special
                        ' character leaves input open.
                        If Len(CharDialogue) < 12 Then CharDialogue = CharDialogue + e.KeyChar
                        CanPutCR = False
                    End If
                End If
            Case 0
                If CanPutReg Then
                    ' Backspace removes text from the selected field. Tab is ignored, so it can
                    ' move between boxes without being typed.
                    If e.KeyChar = ChrW(Keys.Back) Then
                        BackSpaceText(RegisterStr(registerSelBox))
                    Else
                        If e.KeyChar <> vbTab Then
                            Select Case registerSelBox
                                Case 1
                                    ' Box 1 takes up to 12 characters with no specials. The check
                                    ' is Len < 12, so the 12th character is still accepted and the
                                    ' 13th is refused.
                                    If CheckSpecialChar(e.KeyChar) = False Then
                                        If Len(RegisterStr(registerSelBox)) < 12 Then
                                            RegisterStr(registerSelBox) += e.KeyChar
                                        End If
                                    End If
                                Case 2
                                    If Len(RegisterStr(registerSelBox)) < 50 Then
                                        If CheckSpecialChar(e.KeyChar) Then
                                            Select Case e.KeyChar
                                                Case "_", "-", ".", "@"
                                                    RegisterStr(registerSelBox) += e.KeyChar
                                                Case Else
                                                    'Not Valid
                                            End Select
                                        Else
                                            RegisterStr(registerSelBox) += e.KeyChar
                                        End If
                                    End If
                                ' Boxes 3 and 4 share one rule: up to 18 characters with no
                                ' specials.
                                Case 3, 4
                                    If CheckSpecialChar(e.KeyChar) = False Then
                                        If Len(RegisterStr(registerSelBox)) < 18 Then
                                            RegisterStr(registerSelBox) += e.KeyChar
                                        End If
                                    End If
                                Case 5
                                    If CheckSpecialChar(e.KeyChar) = False Then
                                        If Len(RegisterStr(registerSelBox)) < 6 Then
                                            ' Box 5 keeps at most 6 characters, and each one is
                                            ' stored in upper case as it is typed.
                                            RegisterStr(registerSelBox) += e.KeyChar.ToString.ToUpper
                                        End If
                                    End If
                            End Select
                            CanPutReg = False
                        End If
                    End If
                End If
            Case 15
                If CanPutAccount Then
                    If e.KeyChar = ChrW(Keys.Back) Then
                        BackSpaceText(AccountStr(accountSelBox))
                    Else
                        If e.KeyChar <> vbTab Then
                            Select Case accountSelBox
                                ' The same per-box limits as the register screen are passed to
                                ' AddCharToString: 12, 18, 18, 18 and 6. Box 2 is the only one
                                ' called with False.
                                Case 1 : AddCharToString(AccountStr(accountSelBox), e.KeyChar, 12, True)
                                Case 2 : AddCharToString(AccountStr(accountSelBox), e.KeyChar, 18, False)
                                Case 3, 4 : AddCharToString(AccountStr(accountSelBox), e.KeyChar, 18, True)
                                Case 5
                                    AddCharToString(AccountStr(accountSelBox), e.KeyChar, 6, True)
                                    ' The whole box-5 string is upper-cased after each addition.
                                    ' The null or empty check skips that step when nothing has
                                    ' been stored yet.
                                    If Not String.IsNullOrEmpty(AccountStr(accountSelBox)) Then AccountStr(accountSelBox) = AccountStr(accountSelBox).ToUpper
                            End Select
                            CanPutAccount = False
                        End If
                    End If
                End If
            Case 10
                If CanPutDelChar Then
                    ' The confirmation text on the delete-character screen takes at most 3
                    ' non-special characters.
                    If Len(DelCharDialog) < 3 And CheckSpecialChar(e.KeyChar) = False Then DelCharDialog = DelCharDialog + e.KeyChar
                    CanPutDelChar = False
                End If
            Case 19
                If CanPutGetUser Then
                    If e.KeyChar = ChrW(Keys.Back) Then
                        BackSpaceText(GetUserStr(getuserSelBox))
                    Else
                        If e.KeyChar <> vbTab Then
                            Select Case getuserSelBox
                                Case 1
                                    ' Field 1 uses the same rule as the register screen's box 2:
                                    ' up to 50 characters, and of the specials only _, -, . and @.
                                    If Len(GetUserStr(getuserSelBox)) < 50 Then
                                        If CheckSpecialChar(e.KeyChar) Then
                                            Select Case e.KeyChar
                                                Case "_", "-", ".", "@"
                                                    GetUserStr(getuserSelBox) += e.KeyChar
                                                Case Else
                                                    'Not Valid
                                            End Select
                                        Else
                                            GetUserStr(getuserSelBox) += e.KeyChar
                                        End If
                                    End If
                                Case 2
                                    AddCharToString(GetUserStr(getuserSelBox), e.KeyChar, 6, True)
                                    ' Field 2 takes up to 6 characters, and after each key the
                                    ' whole string is upper-cased, the same as the account
                                    ' screen's box 5.
                                    If Not String.IsNullOrEmpty(GetUserStr(getuserSelBox)) Then GetUserStr(getuserSelBox) = GetUserStr(getuserSelBox).ToUpper
                            End Select

                            CanPutGetUser = False
                        End If
                    End If
                End If
            Case 18
                If CanPutResetPW Then
                    If e.KeyChar = ChrW(Keys.Back) Then
                        BackSpaceText(ResetPassStr(restartpwSelBox))
                    Else
                        If e.KeyChar <> vbTab Then
                            Select Case restartpwSelBox
                                Case 1
                                    ' Field 1 takes up to 50 characters, and _, -, . and @ are the
                                    ' only special characters accepted.
                                    If Len(ResetPassStr(restartpwSelBox)) < 50 Then
                                        If CheckSpecialChar(e.KeyChar) Then
                                            Select Case e.KeyChar
                                                Case "_", "-", ".", "@"
                                                    ResetPassStr(restartpwSelBox) += e.KeyChar
                                                Case Else
                                                    'Not Valid
                                            End Select
                                        Else
                                            ResetPassStr(restartpwSelBox) += e.KeyChar
                                        End If
                                    End If
                                Case 2
                                    ' Field 2 is a 6-character code that is kept in upper case.
                                    AddCharToString(ResetPassStr(restartpwSelBox), e.KeyChar, 6, True)
                                    If Not String.IsNullOrEmpty(ResetPassStr(restartpwSelBox)) Then ResetPassStr(restartpwSelBox) = ResetPassStr(restartpwSelBox).ToUpper
                            End Select
                            CanPutResetPW = False
                        End If
                    End If
                End If
            Case 11
                ' In game, typing goes to the chat line when it is open. Otherwise the character
                ' goes to whichever input window is visible.
                If OnChat Then
                    'In Chat writing
                    If CanWrite And Not (GetAlphabeth(e.KeyChar) = -1) Then
                        ' Check if we have reached the limit
                        If Len(sDialogue) + 1 > IIf(SetPlayerStoreTitle, GetMaxPlayerStoreTitleLength(), 80) Then
                            Exit Sub
                        Else
                            sDialogue = String.Format("{0}{1}", sDialogue, e.KeyChar)
                            ' UnicodeText is rebuilt from the whole dialogue after each character
                            ' so the two stay in step.
                            UnicodeText = StringToUnicode(sDialogue)
                            ' add keypress
                            CanWrite = False
                        End If
                    End If
                Else
                    'Megaphone
                    If GUIWindow(68).Visible = True Then
                        ' The megaphone message takes at most 50 characters, and it only accepts
                        ' characters that GetAlphabeth recognises. Exit Select below skips the
                        ' cash-shop and currency checks while this window is open.
                        If GUIWindow(68).CanWrite = True Then
                            If GetAlphabeth(e.KeyChar) = -1 Then Exit Sub

                            If (Len(Megaphone.Message) + 1) > 50 Then
                                Exit Sub
                            End If

                            Megaphone.Message = String.Format("{0}{1}", Megaphone.Message, e.KeyChar)
                            GUIWindow(68).CanWrite = False
                        End If
                        Exit Select
                    ElseIf GUIWindow(21).Visible = True Then ' Accept decline code
                        ' Backspace trims the last character of textCode and does nothing when
                        ' textCode is already empty.
                        If e.KeyChar = ChrW(Keys.Back) Then
                            If Len(textCode) > 0 Then
                                textCode = Mid$(textCode, 1, Len(textCode) - 1)
                            End If
                        Else
                            ' The upper-cased character is tested, but the character appended
                            ' keeps its original case. Up to 25 characters are kept. A special
                            ' character falls through to the cash-shop and currency checks below.
                            If CheckSpecialChar(CStr(UCase(e.KeyChar))) = False Then
                                If Len(textCode) < 25 Then
                                    textCode = textCode & e.KeyChar
                                End If
                                CanPutCode = True
                                Exit Select
                            End If
                        End If
                    End If

                    'Code putting cash
                    If GUIWindow(56).Visible = True AndAlso modUI_CashShop.CashShopPopUpType = 1 Then
                        If e.KeyChar = ChrW(Keys.Back) Then
                            If Len(modUI_CashShop.CashShopPopUpCode) > 0 Then
                                modUI_CashShop.CashShopPopUpCode = Mid$(modUI_CashShop.CashShopPopUpCode, 1, Len(modUI_CashShop.CashShopPopUpCode) - 1)
                            End If
                        Else
                            If CheckSpecialChar(CStr(UCase(e.KeyChar))) = False Then
                                If Len(modUI_CashShop.CashShopPopUpCode) < 17 Then
                                    ' Unlike textCode, the coupon is stored in upper case and
                                    ' capped at 17 characters.
                                    modUI_CashShop.CashShopPopUpCode = modUI_CashShop.CashShopPopUpCode & UCase(e.KeyChar)
                                End If
                                modUI_CashShop.CanPutCouponCode = True
                            End If
                        End If
                    End If

                    'Trade/Bank
                    If GUIWindow(15).Visible = True Then
                        If canPutCurrency = True Then
                            ' Asc gives the character code, and for Enter and Backspace that
                            ' equals the Keys values 13 and 8. Every other non-digit is marked
                            ' handled and refused, and the flag is still cleared.
                            If Asc(e.KeyChar) <> Keys.Return AndAlso Asc(e.KeyChar) <> Keys.Back AndAlso Not IsNumeric(e.KeyChar) Then
                                e.Handled = True
                                canPutCurrency = False
                                Exit Sub
                            End If

                            ' Digits, Enter and Backspace are passed to UI_Currency.Write one at a
                            ' time.
                            UI_Currency.Write(e.KeyChar)
                            canPutCurrency = False
                        End If
                    End If
                End If
            Case 12

            Case 13

            Case 14

            Case 16

            Case 17

        End Select
    End Sub

    Private Sub frmMainGame_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If Not Me.Focus Then Exit Sub

        ' Key releases go through HandleKeyUp, which is also called for mouse buttons from
        ' picscreen_MouseUp.
        HandleKeyUp(e.KeyCode)
    End Sub

    Public Sub HandleKeyUp(ByVal Key As System.Windows.Forms.Keys)
        ' Fishing stops on every key release, even before the InGame check.
        FishingRod = False 'stops fishing
        If InGame Then
            If CanMoveNow Then
                'Check to see if a player moved
                If Key = PlayerHotkeys(0).KeyCode Then
                    If CPlayer.buffs.confused = True Then
                        SetKeyUp(1)
                    Else
                        SetKeyUp(0)
                    End If
                End If

                If Key = PlayerHotkeys(1).KeyCode Then
                    If CPlayer.buffs.confused = True Then
                        SetKeyUp(0)
                    Else
                        SetKeyUp(1)
                    End If
                End If

                If Key = PlayerHotkeys(2).KeyCode Then
                    If CPlayer.buffs.confused = True Then
                        SetKeyUp(3)
                    Else
                        SetKeyUp(2)
                    End If
                End If

                If Key = PlayerHotkeys(3).KeyCode Then
                    If CPlayer.buffs.confused = True Then
                        SetKeyUp(2)
                    Else
                        SetKeyUp(3)
                    End If
                End If
            End If

            'Check the Hotbar'
            If Not inString() Then
                ' Hotbar slots are stored from PlayerHotkeys index 8 onward, so i = 1 reads index
                ' 8 and i = 16 reads index 23. The slot number i is sent, not the array index.
                ' This is skipped while inString reports that text is being typed.
                For i = 1 To 16
                    If PlayerHotkeys(8 + (i - 1)).KeyCode = Key Then SendHotBarKeyUp(CByte(i))
                Next
            End If

            'Check shift key is up
            If Key = Keys.ShiftKey Then ShiftDown = False

            ' Cases are tested in order 7, 26, 27, the lock-target key, 6, so if two of these share a key only the
            ' first is released.
            Select Case Key
                Case PlayerHotkeys(7).KeyCode
                    PlayerHotkeys(7).Pressed = False
                Case PlayerHotkeys(26).KeyCode
                    PlayerHotkeys(26).Pressed = False
                Case PlayerHotkeys(27).KeyCode
                    PlayerHotkeys(27).Pressed = False
                Case PlayerHotkeys(HotbarKeys.LockTarget).KeyCode
                    PlayerHotkeys(HotbarKeys.LockTarget).Pressed = False
                Case PlayerHotkeys(6).KeyCode
                    PlayerHotkeys(6).Pressed = False
                    ' Releasing hotkey 6 also calls Increase on the strength game when one exists.
                    ' Because of the Select order above, a key shared with slots 7, 26, 27 or the
                    ' lock-target slot does not reach this.
                    If IsNothing(interfaceStrengthGameInstance) = False Then interfaceStrengthGameInstance.Increase()
            End Select
        End If

    End Sub

    Private Sub frmMainGame_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The blank icon from the startup folder becomes the form cursor unless the Windows cursor
        ' option is on.
        Dim pathtoicon As String = Application.StartupPath & "\data files\graphics\blank.ico"

        If Options.WindowsCursor Then
            Me.Cursor = Cursors.Default
        Else
            LoadGameCursor(New Cursor(pathtoicon))
        End If

        ' DoTheResChange is set on the shared flag here. In frmMainGame_Resize a local with the
        ' same name hides it.
        DoTheResChange = True

        Select Case MenuGUIs
            Case 0, 9, RenderState.Logo 'Pre game
                menuShowLine = "l"
                ' A form opened with MenuGUIs 0, or on the logo while the textures load, is moved to 9, so login always shows first.
                MenuGUIs = 9 'Show login window by default.
                createChar.ClassSelect = 1
                ' Before the first login the data directories are checked and a connection is
                ' opened. If the connection drops later, tmrConnect_Tick retries it.
                CheckDirectories()
                Connect()
            Case 11 'In game
                OnChat = False
                ' Opening the form in game resets the chat to closed and shows the minimap.
                MiniMapOn = True
                Dim res = SystemInformation.PrimaryMonitorSize
                Dim CheckVideoHeight As Integer = res.Height
                Dim CheckVideoWidth As Integer = res.Width
                OnChat = False
                chatShowLine = "|"
                'Make window in new position without border
                picscreen.Left = 0
                picscreen.Top = 0
        End Select
    End Sub

    Private Sub pnlGeneral_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Private Sub picscreen_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picscreen.MouseMove
        Try

            Dim dX As Integer
            Dim dY As Integer

            Dim offsetX As Integer
            Dim offsetY As Integer

            ' The previous clamped pointer position is kept so that the drag distance is measured
            ' between two consecutive clamped positions.
            offsetX = GlobalX
            offsetY = GlobalY

            GlobalX = e.X
            GlobalY = e.Y

            ' The pixel position plus the zoomed camera offset, integer-divided by the zoomed
            ' 32-pixel tile, is added to the first visible tile. For example, with e.X 100,
            ' Camera.Left 16, GameZoom 1 and TileView.left 10, the result is 10 + 116 \ 32 = 13.
            ' With GameZoom 2 it is 10 + (100 + 32) \ 64 = 12.
            CurX = TileView.left + ((e.Location.X + (Camera.Left * GameZoom)) \ (32 * GameZoom))
            CurY = TileView.top + ((e.Location.Y + (Camera.Top * GameZoom)) \ (32 * GameZoom))

            If GlobalX < 0 Then GlobalX = 0
            If GlobalY < 0 Then GlobalY = 0

            ' The cursor record takes the raw pixel position, which is not clamped, together with
            ' the tile coordinates.
            curCursor = New GCursor(e.X, e.Y, CShort(CurX), CShort(CurY))

            ' Clamping keeps the pointer 18 pixels above the bottom and 28 pixels left of the
            ' right edge, so an 800-wide screen caps GlobalX at 772.
            If GlobalY > (ScreenHeight - 18) Then GlobalY = (ScreenHeight - 18)
            If GlobalX > ScreenWidth - 28 Then GlobalX = ScreenWidth - 28

            If mouseClicked = True Then
                ' Both branches give the signed change GlobalX minus the old position. Going from
                ' 100 to 90 gives 10, and negating it gives -10, which moves the window left.
                If GlobalX > offsetX Then
                    offsetX = (GlobalX - offsetX)
                Else
                    offsetX = offsetX - GlobalX
                    offsetX = offsetX * -1
                End If

                If GlobalY > offsetY Then
                    offsetY = (GlobalY - offsetY)
                Else
                    offsetY = offsetY - GlobalY
                    offsetY = offsetY * -1
                End If

                If Not IsNothing(GUIWindow) Then
                    ' mouseState names the window being dragged, counted from 1. Zero, or a value
                    ' past the last GUIWindow, means there is no drag.
                    If mouseState > 0 AndAlso Not (mouseState > UBound(GUIWindow)) Then
                        If mouseState > 0 Or mouseState <= Byte.MaxValue Then
                            With GUIWindow(mouseState)
                                If .Drag = True Then
                                    Dim startPosX As Integer = .X
                                    Dim startPosY As Integer = .Y

                                    'Change position X
                                    dX = .X + offsetX

                                    ' Each axis is checked on its own. A step that would put the
                                    ' window's left or top edge below 0, or its far edge past the
                                    ' screen, is skipped for that axis only. For example, with
                                    ' ScreenWidth 800, a UI width of 200 and X 590, a move of +20
                                    ' reaches 810 and X stays at 590.
                                    If dX >= 0 Then
                                        If dX + GetUISize(mouseState).X <= ScreenWidth Then
                                            .X += offsetX
                                        End If
                                    End If

                                    'Change position Y
                                    dY = .Y + offsetY

                                    If dY >= 0 Then
                                        If dY + GetUISize(mouseState).Y <= ScreenHeight Then
                                            .Y += offsetY
                                        End If
                                    End If

                                    If .X <> startPosX Or .Y <> startPosY Then
                                        ' Window numbers start at 1, while the saved positions
                                        ' start at 0, so window 1 is stored in Pos(0).
                                        ' TrySaveInterface asks for the layout to be written out.
                                        OptionsInterface.Pos(CByte(mouseState) - 1) = New Vector2(.X, .Y)

                                        'Save interface
                                        TrySaveInterface = True
                                    End If
                                End If
                            End With
                        End If
                    End If
                End If
            End If

            ' This is called after CurX/CurY and any drag are updated, and it receives the clamped
            ' position.
            HandleMouseMove(GlobalX, GlobalY, e.Button)

            'Is placing or deleting a tile in map editor?
            If InMapEditor Then
                ' While a button is held, moving repaints tiles in the editor. The True tells it
                ' this is a drag, not the first press.
                If e.Button = MouseButtons.Left Or e.Button = MouseButtons.Right Then MapEditorMouseDown((CType(e.Button, MouseButtons)), e.X, e.Y, True)
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub frmMainGame_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' This local hides the shared flag, and because it is always True, Case DoTheResChange
        ' below matches when FullScreen is True.
        Dim DoTheResChange As Boolean = True ' Only change the res with fullscreen
        Try

            Select Case FullScreen
                Case False
                    Me.TopMost = False
                ' Full screen snaps the form to the top edge and keeps it above other windows. In
                ' windowed mode TopMost is turned off.
                Case DoTheResChange
                    Me.Top = 0
                    Me.TopMost = True
            End Select

            'Set resolution
            ScreenWidth = SetScreenResolution(Options.Resolution).X
            ScreenHeight = SetScreenResolution(Options.Resolution).Y

            'Make window in new position without border
            Me.picscreen.Top = 0
            Me.picscreen.Left = 0

            'Sets the camera offsets, 1 for right side and 1 for bottom offset
            SetCamera()

            If InGame Then
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        ' DoEvents runs even when the resize threw, so pending window messages are still
        ' processed.
        DoEvents()
    End Sub

    Public Function CensorWord(ByVal sString As String) As String
        ' Returns one asterisk for each character, so "abc" gives "***" and an empty string gives
        ' an empty string.
        CensorWord = StrDup(Len(sString), "*")
    End Function

    Private Function StringToArray(s As String, Optional style As NumberStyles = NumberStyles.None) As Byte()
        Dim encoding As New System.Text.ASCIIEncoding
        ' ASCIIEncoding gives one byte per character and turns any character outside ASCII into
        ' '?'.
        StringToArray = encoding.GetBytes(s)
    End Function

    ''' <summary>
    ''' secondElapsed counts timer ticks spent offline, and minuteElapsed counts in-game ticks since
    ''' the last ping. The names do not match these tick counts.
    ''' </summary>
    Dim secondElapsed As Long
    Dim minuteElapsed As Long

    ''' <summary>
    ''' Declares the user32 SetWindowLong entry point. The empty body is how Visual Basic declares
    ''' an imported function.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As IntPtr) As Integer

    End Function
    Private Sub tmrConnect_Tick(sender As Object, e As EventArgs) Handles tmrConnect.Tick
        'Check every second if the client is connected
        If InGame Then minuteElapsed += 1
        If IsConnected() Then
            If CanGetPing And minuteElapsed >= 5 Then
                'Check the ping every 5 ticks
                SendPing()
                minuteElapsed = 0
            End If
            ServerStatus = "Online"
            Exit Sub
        Else
            secondElapsed += 1
            ' On the tenth offline tick Connect is called, the status becomes Reconnecting and the
            ' count restarts. Other offline ticks show Offline. The count is not reset while
            ' connected, so ticks from separate drops add up.
            If secondElapsed = 10 Then
                'Try to reconnect after 10 seconds
                Call Connect()
                ServerStatus = "Reconnecting"
                secondElapsed = 0
            Else
                ServerStatus = "Offline"
                Exit Sub
            End If
        End If
    End Sub

    Private Sub frmMainGame_MouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter
        If Not Options.WindowsCursor Then
            ' The system cursor is hidden over the form so only the game's own cursor shows, and
            ' it is shown again on leave.
            System.Windows.Forms.Cursor.Hide()
        End If
    End Sub

    Private Sub frmMainGame_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave
        If Not Options.WindowsCursor Then System.Windows.Forms.Cursor.Show()
    End Sub

    Private Sub frmMainGame_LostFocus(sender As Object, e As EventArgs) Handles MyBase.LostFocus
    End Sub

    Private Sub frmMainGame_MouseWheel(sender As Object, e As MouseEventArgs) Handles MyBase.MouseWheel
        If Not InGame Then Exit Sub

        Dim i As Integer
        Dim x As UShort
        Dim foundscrollableitem As Boolean

        ' GUIs 19, 53 and 55 scroll only while the pointer is over one particular button: slot 7
        ' in 19 and 55, slot 3 in 53. Every other GUI falls back to scrolling the chat when the
        ' pointer is over it.
        If ClickOnGUI = 19 Or ClickOnGUI = 53 Or ClickOnGUI = 55 Then
            For i = 1 To 50
                x = CUShort(GUIWindow(ClickOnGUI).button(i))
                ' Button slots are read in order until one fails NotValid with a limit of 500, so
                ' at most 50 slots are checked.
                If NotValid(x, 500) Then Exit For
                If IsTriggerButton(CByte(ClickOnGUI), x, True) Then
                    Select Case ClickOnGUI

                        Case 19
                            If x = GUIWindow(ClickOnGUI).button(7) Then
                                ' A negative Delta means the wheel turned toward the user. It is
                                ' passed as True, which scrolls the list down.
                                UI_QuestBook.MouseInput(3, 4, e.Delta < 0)
                                foundscrollableitem = True
                            End If

                        Case 53
                            If x = GUIWindow(ClickOnGUI).button(3) Then
                                UI_Help.MouseInput(3, 4, e.Delta < 0)
                                foundscrollableitem = True
                            End If

                        Case 55
                            If x = GUIWindow(ClickOnGUI).button(7) Then
                                UI_Buddies.MouseInput(3, 4, e.Delta < 0)
                                foundscrollableitem = True
                            End If
                    End Select
                End If
                ' The loop stops at the first button that scrolled, so one wheel notch scrolls at
                ' most once.
                If foundscrollableitem Then Exit For
            Next

        Else

            If MouseOverChat Then
                UI_Chat.MouseInput(3, 4, e.Delta < 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests whether the last clamped pointer position (GlobalX, GlobalY) lies inside a button that
    ''' can currently be drawn. Any exception is logged and the result is False.
    ''' </summary>
    Function IsTriggerButton(ByVal uiNum As Byte, ByVal buttonNum As UShort, ByVal isLogic As Boolean) As Boolean
        Try

            'Determine which UI and button we are checking, then if it has an action...
            With GUIWindow(uiNum)
                ' For a zoomed window both the position and the size are scaled by ScreenZoom. A
                ' button at (100, 50) sized 40 by 20 at zoom 1.5 is tested at (150, 75) with size
                ' 60 by 30. CInt rounds half values to the nearest even number.
                If .Zoom Then
                    'Calculate up to the player's current resolution
                    Dim aX As Integer = GetButtonPosition(uiNum, buttonNum, False).X
                    Dim aY As Integer = GetButtonPosition(uiNum, buttonNum, False).Y
                    Dim New_X As Integer = CInt(aX * ScreenZoom)
                    Dim New_Y As Integer = CInt(aY * ScreenZoom)

                    Dim FinalSize As New Vector2(CInt(Buttons(buttonNum).Width * ScreenZoom), CInt(Buttons(buttonNum).Height * ScreenZoom))

                    If CanDrawButton(uiNum, buttonNum) AndAlso IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(New_X, New_Y), FinalSize, False) Then Return True
                Else
                    ' Without zoom the position from GetButtonPosition and the button's stored
                    ' size are used as they are.
                    Dim aX As Integer = GetButtonPosition(uiNum, buttonNum, False).X
                    Dim aY As Integer = GetButtonPosition(uiNum, buttonNum, False).Y

                    Dim FinalSize As New Vector2(Buttons(buttonNum).Width, Buttons(buttonNum).Height)

                    If CanDrawButton(uiNum, buttonNum) AndAlso IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(aX, aY), FinalSize, False) Then Return True
                End If
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        Return False
    End Function
End Class

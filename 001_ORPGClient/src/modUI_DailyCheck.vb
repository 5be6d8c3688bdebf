''' <summary>
''' Draws and handles the 28-day reward calendar, both in its own window and as a three-slot strip
''' inside the newspaper window. The DailyCheck array holds one reward per day (slots 1 to 28),
''' dailyCheckCount counts the rewards already claimed, and dailyCheckDate starts the 28-day period
''' shown as the date range. DrawUI_DailyCheck lays the grid out in unscaled window coordinates,
''' while IsDailyCheck repeats the same layout multiplied by ScreenZoom to find the slot under the
''' cursor, so the two must change together. A left click on the window's first button goes through
''' TryDailyCheck, which checks the claim date and inventory space before sending the claim.
''' </summary>
Module modUI_DailyCheck

    ''' <summary>
    ''' Reward slots are 1-based, so the code reads DailyCheck(1) through DailyCheck(MaxDailyCheck).
    ''' </summary>
    Public Const MaxDailyCheck As Byte = 28
    ''' <summary>
    ''' Newspaper layout values; IsDailyCheck doubles NewsDailyCheckOffset for its horizontal step,
    ''' giving 68 unscaled pixels between slots.
    ''' </summary>
    Public Const NewsDailyCheckColumns As Byte = 14
    Public Const NewsDailyCheckOffset As Byte = 34
    Public Const NewsDailyCheckLeft As Byte = 23
    Public Const NewsDailyCheckTop As Integer = 249
    Public Const DailyCheckTop As Integer = 65
    ''' <summary>
    ''' Grid for the daily window: slot i sits in row (i - 1) \ 7 and column (i - 1) Mod 7, with
    ''' cells 38 pixels apart.
    ''' </summary>
    Public Const DailyCheckOffset As Integer = 38
    Public Const DailyCheckLeft As Integer = 23
    Public Const DailyCheckColumns As Integer = 7

    Public forceOpenDailyCheck As Boolean = True
    Public DailyCheck() As clsItem.InvItemRec

    ''' <summary>
    ''' Slots 1 to this value get the claimed marker, and the next claim is slot dailyCheckCount +
    ''' 1.
    ''' </summary>
    Public dailyCheckCount As Byte
    ''' <summary>
    ''' Last claim date; a year of 1 or less (the unset Date value) skips the already-claimed check
    ''' in TryDailyCheck.
    ''' </summary>
    Public dailyCheckPlayerDate As Date
    Public dailyCheckDate As Date
    Public lastDailyCheckAccount As String

    Public Sub DrawUI_DailyCheck(X As Integer, Y As Integer, Size As Vector2)
        Dim desc As String

        RenderTexture(Tex_UI(GUIWindow(UIEnum.DAILYCHECK).pic).graphic.texture, X, Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow)

        DrawUITitle(UIEnum.DailyCheck, New Vector2(X, Y), Lang.Custom)

        ' The range runs from dailyCheckDate to 27 days later, 28 days inclusive, written
        ' day/month/year without zero padding.
        desc = dailyCheckDate.Day & "/" & dailyCheckDate.Month & "/" & dailyCheckDate.Year & " al " &
               DailyCheckDate.AddDays(27).Day & "/" & DailyCheckDate.AddDays(27).Month & "/" & DailyCheckDate.AddDays(27).Year

        DrawFonte(desc, dfColor, AlignCenter(desc, X + 156, 5), Y + 41, FontType.medium, GameWindow, False, 5)

        Dim nY As Integer
        Dim nX As Integer
        Dim tempNum As Long
        For i As Integer = 1 To MaxDailyCheck
            ' Example: i = 9 gives row 1 and column 1, so the slot is drawn at X + 61, Y + 103.
            nY = Y + DailyCheckTop + ((DailyCheckOffset) * ((i - 1) \ DailyCheckColumns))
            nX = X + DailyCheckLeft + ((DailyCheckOffset) * ((i - 1) Mod DailyCheckColumns))

            ' The empty slot frame is drawn for every day, even when no reward is set.
            RenderTexture(Tex_UI(18).graphic.texture, nX, nY, 0, 0, 32, 32, 32, 32, dfColor, GameWindow)
            If DailyCheck(i).num > 0 Then
                DrawItemIcon(DailyCheck(i).num, New Vector2(nX, nY))
                If dailyCheckCount >= i Then
                    RenderTexture(Tex_UI(174).graphic.texture, nX + 4, nY + 5, 4, 5, 24, 21, 24, 21, dfColor, GameWindow)
                End If

                tempNum = DailyCheck(i).value
                If tempNum > 0 Then
                    DrawFonte(tempNum.ToString, dfColor, nX, nY + 20, FontType.medium, GameWindow, False)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Draws only while the matching window is visible and is the one ClickOnGUI reports, then
    ''' shows the hovered reward's description half an icon from the cursor, divided by ScreenZoom.
    ''' </summary>
    Public Sub DrawDailyCheckItemDesc(IsNewspaper As Boolean)
        If IsNewspaper = True Then
            If Not GUIWindow(UIEnum.NEWSPAPER).Visible = True Then Exit Sub
            If Not ClickOnGUI = UIEnum.NEWSPAPER Then Exit Sub
        Else
            If Not GUIWindow(UIEnum.DAILYCHECK).Visible = True Then Exit Sub
            If Not ClickOnGUI = UIEnum.DAILYCHECK Then Exit Sub
        End If

        Dim itemNum As Byte = IsDailyCheck(New Vector2(GlobalX, GlobalY), IsNewspaper)
        If itemNum > 0 Then
            Dim newItemNum As UShort = DailyCheck(itemNum).num
            DrawItemDescription(newItemNum, (GlobalX + (32 \ 2)) / ScreenZoom, (GlobalY + (32 \ 2)) / ScreenZoom)
        End If
    End Sub
    ''' <summary>
    ''' Returns the slot under Pos, which is in zoomed screen coordinates, or 0 when nothing is hit
    ''' or an exception is swallowed.
    ''' </summary>
    Public Function IsDailyCheck(Pos As Vector2, IsNewspaper As Boolean) As Integer
        Try

            Dim uiPosX As Integer
            Dim uiPosY As Integer
            Dim PosX As Integer
            Dim PosY As Integer
            If IsNewspaper Then
                uiPosX = GetUIPos(UIEnum.NEWSPAPER).X
                uiPosY = GetUIPos(UIEnum.NEWSPAPER).Y

                ' The newspaper shows three consecutive slots starting at dailyCheckCount (1 when
                ' nothing is claimed), pulled back so the last is 28: a count of 5 gives slots 5
                ' to 7, and a count of 27 gives 26 to 28.
                Dim EndLoop As Byte = dailyCheckCount
                If EndLoop = 0 Then EndLoop = 1

                Dim EndLoop2 As Byte = EndLoop + 2

                If EndLoop2 > MaxDailyCheck Then
                    EndLoop2 = MaxDailyCheck
                    EndLoop = EndLoop2 - 2
                End If

                For i As Byte = EndLoop To EndLoop2
                    If DailyCheck(i).num > 0 Then

                        ' All three slots share one row, each 68 * ScreenZoom to the right of the
                        ' last, with a 64 * ScreenZoom square hit box.
                        PosX = (uiPosX + (23 * ScreenZoom)) + ((NewsDailyCheckOffset * ScreenZoom * 2) * ((i - EndLoop) Mod NewsDailyCheckColumns))
                        PosY = (uiPosY + (249 * ScreenZoom)) + (NewsDailyCheckOffset * ScreenZoom)
                        If IsTriggerBox(Pos, New Vector2(PosX, PosY), New Vector2(64 * ScreenZoom, 64 * ScreenZoom)) Then
                            IsDailyCheck = i
                            Exit Function
                        End If
                    End If
                Next
            Else

                ' Same grid as DrawUI_DailyCheck, with every offset multiplied by ScreenZoom and a
                ' 32 * ScreenZoom hit box.
                For i As Integer = 1 To MaxDailyCheck
                    If DailyCheck(i).num > 0 Then

                        uiPosY = GetUIPos(UIEnum.DAILYCHECK).Y
                        PosY = (uiPosY + ((DailyCheckTop * ScreenZoom) + ((DailyCheckOffset * ScreenZoom) * ((i - 1) \ DailyCheckColumns))))

                        uiPosX = GetUIPos(UIEnum.DAILYCHECK).X
                        PosX = (uiPosX + ((DailyCheckLeft * ScreenZoom) + ((DailyCheckOffset * ScreenZoom) * ((i - 1) Mod DailyCheckColumns))))
                        If IsTriggerBox(Pos, New Vector2(PosX, PosY), New Vector2(32 * ScreenZoom, 32 * ScreenZoom)) Then
                            IsDailyCheck = i
                            Exit Function
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Stops once all 28 days are claimed, and refuses a second claim on the same calendar day
    ''' while the GetDayDifference result between the last claim and the period start is under 28.
    ''' </summary>
    Public Sub TryDailyCheck()
        If DailyCheckCount >= 28 Then Exit Sub

        If Not DailyCheckPlayerDate.Year <= 1 Then
            Dim xDiff As Integer = GetDayDifference(DailyCheckPlayerDate, dailyCheckDate)
            If xDiff < 28 Then
                ' The full calendar date is compared with the last claim date.
                If DateAndTime.Now.Date = DailyCheckPlayerDate.Date Then
                    CheckLogMsg(GetText(lang_interface.dailyClaimAlreadyClaimed), getColor.Red)
                    Exit Sub
                End If
            End If
        End If

        ' The reward to be claimed is slot dailyCheckCount + 1; nothing is sent when InventoryFree
        ' fails for it.
        If Not modGameLogic.InventoryFree(DailyCheck(DailyCheckCount + 1).num, DailyCheck(DailyCheckCount + 1).value) Then Exit Sub

        ' The claim goes out as a press of button 1 on the Newspaper window, whichever window the
        ' click came from.
        Send_Button(UIEnum.Newspaper, 1)
    End Sub
    ''' <summary>
    ''' On left mouse-up not taken by the close button, up to 50 window buttons are checked, button
    ''' 1 runs TryDailyCheck, and Swap ends the scan.
    ''' </summary>
    Public Sub Input_DailyCheck(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim Swap As Boolean

        Select Case Handle
            Case InputTypes.MouseUp
                ' Close button
                If Not Input_CloseButton(UIEnum.DailyCheck) Then
                    If myButton = MOUSE.Left Then
                        For X As Integer = 1 To 50
                            Select Case HandleMouseUpByWindow(UIEnum.DAILYCHECK, X, Swap)
                                Case GUIWindow(UIEnum.DAILYCHECK).button(1)
                                    TryDailyCheck()
                            End Select

                            If Swap Then Exit For
                        Next
                    End If
                End If
        End Select
    End Sub

End Module

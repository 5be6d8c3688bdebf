''' <summary>
''' Draws and handles a two-button reply dialogue for trade, party and buddy invitations, driven by
''' the shared dialogueIndex. The draw routine picks the title from dialogueIndex. On release, the
''' input routine turns window button 98 into a True reply and button 99 into a False reply, sent
''' through SendReplyPlayerInvitation with the matching INVITE_ constant. It then clears
''' dialogueIndex and calls GUIAction for the dialogue.
''' </summary>
Module modUI_CustomDialogue
#Region "Custom Dialogue"
    '//////////////////////////////////
    '// Name:        Let me Ask
    '// Description: Generic question dialogue
    '//////////////////////////////////
    Public Const INVITE_PARTY As Byte = 1
    ''' <summary>
    ''' These values differ from the dialogueIndex codes, where 1 is trade, 3 is party and 4 is
    ''' buddy.
    ''' </summary>
    Public Const INVITE_BUDDY As Byte = 2
    Public Const INVITE_TRADE As Byte = 3

    Sub DrawUI_CustomDialogue(X As Integer, Y As Integer, Size As Vector2)
        RenderTexture(Tex_UI(GUIWindow(16).pic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        ' dialogueIndex 2 gets no title.
        Select Case dialogueIndex
            Case 3
                DrawUITitle(UIEnum.CustomDialogue, New Vector2(X, Y + 1), Lang.titlePartyInvitation, Nothing, 4)
            Case 4
                DrawUITitle(UIEnum.CustomDialogue, New Vector2(X, Y + 1), Lang.titleBuddiesInvitation, Nothing, 4)
            Case 1
                DrawUITitle(UIEnum.CustomDialogue, New Vector2(X, Y + 1), Lang.title_TradeRequest, Nothing, 4)
        End Select

        DrawFonte(Dialogue_TextCaption, dfColor, X + 32, Y + 50, 0, GameWindow, False, 5, 15, 150, 1.0F)
    End Sub
    Sub Input_CustomDialogue(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim handled As Boolean
        Select Case Handle
            Case 1 'Mouse Down
                If Not HandleMouseDownByWindow(16, 50, 0) Then
                    Select Case myButton
                        Case 1
                            If Handle = 1 Then
                            ElseIf Handle = 3 Then
                            End If
                        Case 2
                    End Select
                End If
            Case 2
                Select Case myButton
                    Case 1
                        ' Queries the first 50 buttons of window 16; the returned id selects the
                        ' reply. The loop stops as soon as one call reports handled.
                        For i = 1 To 50
                            Select Case HandleMouseUpByWindow(16, i, handled)
                                Case 98
                                    Select Case dialogueIndex
                                        Case 1
                                            Call SendReplyPlayerInvitation(INVITE_TRADE, True)
                                        ' Index 2 sends nothing on accept, but it still clears the
                                        ' dialogue below.
                                        Case 2
                                        Case 3
                                            Call SendReplyPlayerInvitation(INVITE_PARTY, True)
                                        Case 4
                                            Call SendReplyPlayerInvitation(INVITE_BUDDY, True)
                                    End Select
                                    ' With dialogueIndex at 0, a later click matches no case and
                                    ' sends no second reply.
                                    dialogueIndex = 0
                                    Call GUIAction(UIEnum.CustomDialogue, True, False)

                                Case 99
                                    Select Case dialogueIndex
                                        Case 1
                                            Call SendReplyPlayerInvitation(INVITE_TRADE, False)
                                        Case 3
                                            Call SendReplyPlayerInvitation(INVITE_PARTY, False)
                                        Case 4
                                            Call SendReplyPlayerInvitation(INVITE_BUDDY, False)
                                    End Select
                                    dialogueIndex = 0
                                    Call GUIAction(UIEnum.CustomDialogue, True, False)
                            End Select
                            If handled Then Exit For
                        Next
                    Case 2
                End Select
        End Select
    End Sub
#End Region
End Module

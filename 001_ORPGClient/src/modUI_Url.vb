''' <summary>
''' Shows a pending promotion link (PromotionURL) in GUIWindow 62, cut to 35 characters. The confirm
''' button opens it on a separate thread through GoToURL, which only launches absolute http or https
''' addresses and swallows any error. Either button closes the window and clears the link, so a link
''' is shown once.
''' </summary>
Module modUI_Url

    ''' <summary>
    ''' Nothing means no link to show, and DrawUI_Url then draws nothing.
    ''' </summary>
    Public PromotionURL As String

    Public Sub DrawUI_Url(X As Integer, Y As Integer, Size As Vector2)

        If PromotionURL Is Nothing Then Exit Sub
        Dim P As New Vector2(X, Y)

        Dim tempText = PromotionURL

        ' A longer link keeps its first 35 characters plus "...", so a 50-character link shows as
        ' 38.
        If PromotionURL.Length > 35 Then
            tempText = PromotionURL.Remove(35, PromotionURL.Length - 35) & "..."
        End If

        With GUIWindow(62)

            RenderTexture(Tex_UI(.pic).Graphic.texture, P.x, P.y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfcolor, GameWindow)
        End With


        DrawUITitle(UIEnum.URL, New Vector2(P.x, P.y - 11), lang.Custom)

        DrawFonte(GetText(463), dfcolor, AlignCenter(GetText(463), P.x + 173, 1), P.y + 36, 0, GameWindow, False, 1)
        DrawFonte(tempText, dfcolor, AlignCenter(tempText, P.x + 174, 1), P.y + 56, 0, GameWindow, False, 1)

    End Sub

    Public Sub GoToURL(Url As String)
        Try
            'Only web links are opened
            Dim target As Uri = Nothing
            If Not Uri.TryCreate(Url, UriKind.Absolute, target) OrElse (target.Scheme <> Uri.UriSchemeHttp AndAlso target.Scheme <> Uri.UriSchemeHttps) Then Exit Sub
            ' On Linux the desktop's handler is xdg-open, which Mono's shell execute does not reach.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' The URL is quoted so the shell passes it as a single argument.
                System.Diagnostics.Process.Start("xdg-open", $"""{Url}""")
            Else
                System.Diagnostics.Process.Start(Url)
            End If
        Catch
        End Try
    End Sub


    Public Sub Input_Url(myButton As Byte, Handle As Byte)

        Dim Break As Boolean

        Select Case Handle

            Case 1

                If Not HandleMouseDownByWindow(62, 50) Then
                    Select Case myButton

                        Case 1

                        Case 2

                    End Select
                End If
            Case 2

                For i As Integer = 1 To 50
                    Select Case HandleMouseUpByWindow(62, i, Break)
                        Case GUIWindow(62).button(1)
                            ' For strings, comparing with Nothing treats it as empty, so an empty
                            ' link is not opened either.
                            If PromotionURL <> Nothing Then
                                ' The link is handed to StartThread before the field is cleared
                                ' two lines later.
                                Dim thread = New Threading.Thread(AddressOf modUI_Url.GoToURL)
                                StartThread(thread, PromotionURL)
                            End If
                            GUIAction(UIEnum.URL, True)
                            PromotionURL = Nothing
                        Case GUIWindow(62).button(2)
                            GUIAction(UIEnum.URL, True)
                            PromotionURL = Nothing
                    End Select
                    If Break Then Exit For

                Next

        End Select

    End Sub

End Module

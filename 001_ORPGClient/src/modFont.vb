Imports SFML.Graphics

Module modFont

    Sub Init_Fonts()
        Try
            ' Fonts use slots 1 and 2, and slot 0 stays empty.
            ReDim GameFont(2)

            '// The integer is for more categories to dinamic change the font
            GameFont(1) = New Font(GetAppPath() & "/data files/" & "calibri.ttf")
            GameFont(2) = New Font(GetAppPath() & "/data files/" & "Enchanted-Land.otf")
            '// We add more fonts here and we can switch it on the gameoptions and chat options

        Catch ex As NullReferenceException
            GetExceptionInfo(ex)
        End Try

        '// Temporal Hack, just experimental
        TryReloadFont = False
    End Sub

End Module

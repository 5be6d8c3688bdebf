''' <summary>
''' Finds the first free spell slot in a category's fixed range: 1-12 for SkillSet, 13-30 for Spell,
''' 31-42 for Vip. A slot is free when GetPlayerSpell returns 0; a full range, an unmatched category
''' or an error all give 0.
''' </summary>
Module modSkill

    Public Function FindOpenSpellSlot(splCategory As Byte) As Integer
        Dim i As Integer,
            validSlot As New Vector2(0, 0)

        Try
            Select Case splCategory
                Case SkillCategory.SkillSet
                    validSlot = New Vector2(1, 12)

                Case SkillCategory.Spell
                    validSlot = New Vector2(13, 30)

                Case SkillCategory.Vip
                    validSlot = New Vector2(31, 42)
            End Select

            For i = validSlot.x To validSlot.y
                If GetPlayerSpell(i) = 0 Then
                    FindOpenSpellSlot = i
                    Exit Function
                End If
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, False)
            FindOpenSpellSlot = 0
        End Try

    End Function

End Module

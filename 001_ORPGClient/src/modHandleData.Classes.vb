Partial Module modHandleData

    ''' <summary>
    ''' Server message 3 (SClassesData): the class list that character creation (LoadCharClass,
    ''' MenuState 5) and the editors read from Classes(1 .. Max_Classes). Layout after the I64
    ''' message number:
    '''   B classCount
    '''   per class 1 .. classCount:
    '''     Str name
    '''     (Stats.count - 1) x B stat            (strength .. agility)
    '''     (Vitals.Vital_Count - 1) x I64 vital  (HP, MP, SP)
    '''     B spriteCount, then per sprite:  Str name, I32 male, I32 female, I32 maleFace, I32 femaleFace, Bool premium
    '''     B hairCount,   then per hair:    Str name, I32 male, I32 female, I32 maleFace, I32 femaleFace, Bool premium
    '''     B tintCount,   then per tint:    Str name, Str colour "R;G;B;A;", Bool premium
    ''' Every list is stored 1-based, so index 0 stays empty and a count of 0 leaves only index 0.
    ''' The hair list keeps one empty entry after the last, which the hair search of Create
    ''' (MenuState 5) leaves out. The class the creation screen shows is loaded from the new list.
    ''' </summary>
    Private Sub Packet_ClassesData(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SClassesData Then Exit Sub

                Dim classCount As Byte = buffer.ReadByte(True)
                Dim newClasses(classCount) As ClassRec

                For i As Integer = 1 To classCount
                    With newClasses(i)
                        .Name = buffer.ReadString(True)
                        ReDim .Stat(Stats.count - 1)
                        For n As Integer = 1 To Stats.count - 1
                            .Stat(n) = buffer.ReadByte(True)
                        Next
                        ReDim .Vital(Vitals.Vital_Count - 1)
                        For n As Integer = 1 To Vitals.Vital_Count - 1
                            .Vital(n) = buffer.ReadLong(True)
                        Next
                        .Sprite = ReadClassSprites(buffer)
                        .Hair = ReadClassSprites(buffer)
                        ReDim Preserve .Hair(UBound(.Hair) + 1)
                        ReDim .HairTint(buffer.ReadByte(True))
                        For n As Integer = 1 To UBound(.HairTint)
                            .HairTint(n).Name = buffer.ReadString(True)
                            .HairTint(n).Color = ConvStringToRGBA(buffer.ReadString(True))
                            .HairTint(n).Premium = buffer.ReadBoolean(True)
                        Next
                    End With
                Next

                Classes = newClasses
                Max_Classes = classCount
                LoadCharClass(createChar.ClassSelect)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    Private Function ReadClassSprites(ByVal buffer As ByteBuffer) As ClassSpriteRec()
        Dim list(buffer.ReadByte(True)) As ClassSpriteRec
        For n As Integer = 1 To UBound(list)
            list(n).Name = buffer.ReadString(True)
            list(n).Male = buffer.ReadInteger(True)
            list(n).Female = buffer.ReadInteger(True)
            list(n).MFace = buffer.ReadInteger(True)
            list(n).FFace = buffer.ReadInteger(True)
            list(n).Premium = buffer.ReadBoolean(True)
        Next
        Return list
    End Function

End Module

' Converts one chat character into a fixed glyph index: lowercase letters with ñ take 0 to 26,
' uppercase 27 to 53, digits 54 to 63, punctuation, Spanish accented vowels and arrows 64 to 102,
' and the space 103. Any other input gives -1, which marks a character with no index.
Partial Module modGraphics

    ''' <summary>
    ''' Obtiene el número correspondiente a una letra para el texto del chat.
    ''' </summary>
    Public Function GetAlphabeth(Ascii As String) As Long

        ' Every branch below assigns ret, so the single Return always yields either a table index
        ' or -1.
        Dim ret As Long
        Select Case Ascii
            ' Select Case compares the whole string, so an input longer than one character never
            ' matches a case and falls through to -1.
            Case "a"
                ret = 0
            Case "b"
                ret = 1
            Case "c"
                ret = 2
            Case "d"
                ret = 3
            Case "e"
                ret = 4
            Case "f"
                ret = 5
            Case "g"
                ret = 6
            Case "h"
                ret = 7
            Case "i"
                ret = 8
            Case "j"
                ret = 9
            Case "k"
                ret = 10
            Case "l"
                ret = 11
            Case "m"
                ret = 12
            Case "n"
                ret = 13
            ' ñ sits between n and o, which shifts every later lowercase letter up by one: o is
            ' 15, not 14.
            Case "ñ"
                ret = 14
            Case "o"
                ret = 15
            Case "p"
                ret = 16
            Case "q"
                ret = 17
            Case "r"
                ret = 18
            Case "s"
                ret = 19
            Case "t"
                ret = 20
            Case "u"
                ret = 21
            Case "v"
                ret = 22
            Case "w"
                ret = 23
            Case "x"
                ret = 24
            Case "y"
                ret = 25
            Case "z"
                ret = 26
            ' Uppercase starts at 27 because the lowercase block holds 27 letters including ñ; for
            ' example "M" is 27 + 12 = 39.
            Case "A"
                ret = 27
            Case "B"
                ret = 28
            Case "C"
                ret = 29
            Case "D"
                ret = 30
            Case "E"
                ret = 31
            Case "F"
                ret = 32
            Case "G"
                ret = 33
            Case "H"
                ret = 34
            Case "I"
                ret = 35
            Case "J"
                ret = 36
            Case "K"
                ret = 37
            Case "L"
                ret = 38
            Case "M"
                ret = 39
            Case "N"
                ret = 40
            Case "Ñ"
                ret = 41
            Case "O"
                ret = 42
            Case "P"
                ret = 43
            Case "Q"
                ret = 44
            Case "R"
                ret = 45
            Case "S"
                ret = 46
            Case "T"
                ret = 47
            Case "U"
                ret = 48
            Case "V"
                ret = 49
            Case "W"
                ret = 50
            Case "X"
                ret = 51
            Case "Y"
                ret = 52
            Case "Z"
                ret = 53
            ' Digits map as 54 plus their value, so "7" gives 54 + 7 = 61.
            Case "0"
                ret = 54
            Case "1"
                ret = 55
            Case "2"
                ret = 56
            Case "3"
                ret = 57
            Case "4"
                ret = 58
            Case "5"
                ret = 59
            Case "6"
                ret = 60
            Case "7"
                ret = 61
            Case "8"
                ret = 62
            Case "9"
                ret = 63
            Case "!"
                ret = 64
            ' Chr(34) is the double quote character, written this way because a bare quote cannot
            ' appear alone inside a string literal.
            Case Chr(34)
                ret = 65 '"
            Case "%"
                ret = 66
            Case "&"
                ret = 67
            ' Three different apostrophe and accent characters share index 68, so they all produce
            ' the same value.
            Case "'", "’", "´"
                ret = 68
            Case "("
                ret = 69
            Case ")"
                ret = 70
            Case "*"
                ret = 71
            Case "+"
                ret = 72
            Case ","
                ret = 73
            Case "-"
                ret = 74
            Case "."
                ret = 75
            Case "/"
                ret = 76
            Case "="
                ret = 77
            Case "?"
                ret = 78
            Case ":"
                ret = 79
            Case ";"
                ret = 80
            ' Brackets take 93 and 94, after the accented capitals, even though they appear here
            ' before the ¿ and ¡ cases.
            Case "["
                ret = 93
            Case "]"
                ret = 94
            ' ¿ is 82 and ¡ is 81; the case order here does not follow the numbering, so the index
            ' comes from each assigned value, not from position.
            Case "¿"
                ret = 82
            Case "¡"
                ret = 81
            Case "á"
                ret = 83
            Case "é"
                ret = 84
            Case "í"
                ret = 85
            Case "ó"
                ret = 86
            Case "ú"
                ret = 87
            Case "Á"
                ret = 88
            Case "É"
                ret = 89
            Case "Í"
                ret = 90
            Case "Ó"
                ret = 91
            Case "Ú"
                ret = 92
            ' Symbols from $ to > continue at 95, directly after the ] bracket at 94.
            Case "$"
                ret = 95
            Case "@"
                ret = 96
            Case "#"
                ret = 97
            Case "_"
                ret = 98
            Case "<"
                ret = 99
            Case ">"
                ret = 100
            ' The left and right arrow characters take 101 and 102, just before the space.
            Case "←"
                ret = 101
            Case "→"
                ret = 102
            ' The space has the highest index, 103, so valid results span 0 to 103 with no gaps.
            Case " " ' ESPACIO
                ret = 103
            ' Any character not listed, including an empty string, lands here and gets -1.
            Case Else
                ret = -1 'Invalid
        End Select

        Return ret

    End Function

End Module

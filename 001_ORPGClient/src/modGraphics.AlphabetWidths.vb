' Maps a single character to a fixed width for text layout, using one of two hand-tuned width
' tables. The Type argument picks the table: any value above 1 selects the first Select Case,
' while 0 and the default of 1 select the second. Both tables cover the same character set: ASCII
' letters and digits, common punctuation, Spanish accented vowels, ñ/Ñ, ¿, ¡ and three arrow
' glyphs. Anything outside that set yields 0. No state is kept between calls, so the function can
' be called in any order and as often as needed.
Imports System.Runtime.InteropServices
Imports System.Text
Imports SFML.Graphics
Imports SFML.System

Partial Module modGraphics

    ''' <summary>
    ''' Ascii is compared whole against one-character case labels, so it must hold exactly one
    ''' character to get a nonzero width. A longer string such as "ab" matches no label and returns
    ''' 0, as does an empty string. The result is a Long, and every value either table produces lies
    ''' between 0 and 12. Summing the results for "Hi" gives 12 + 4 = 16 with Type 2 and 9 + 4 = 13
    ''' with Type 1, which shows how much the choice of table moves a measured line.
    ''' </summary>
    Public Function GetAlphaWidth(ByVal Ascii As String, Optional ByVal Type As Byte = 1) As Long
        Dim [Char] As String = ""

        ' Type is a Byte, so only 0 and 1 land in the Else branch; every value from 2 through 255
        ' uses this first table. The two tables are identical except for most lowercase letters,
        ' H, P, S, the space and the comma. Any width change meant to hold for both tables has to
        ' be made in both Select Case blocks.
        If Type > 1 Then
            ' In this table most lowercase letters are one unit wider than in the second table.
            ' The exceptions run the other way or stay level; for example, "m" is 10 here but 12
            ' in the second table.
            Select Case Ascii
                ' The down, left and right arrows sit in a block with "<", ">" and "_". Each of
                ' these six characters is 10 wide in both tables.
                Case "↓"
                    GetAlphaWidth = 10
                Case "a"
                    GetAlphaWidth = 10
                Case "b"
                    GetAlphaWidth = 10
                Case "c"
                    GetAlphaWidth = 9
                Case "d"
                    GetAlphaWidth = 10
                Case "e"
                    GetAlphaWidth = 9
                Case "f"
                    GetAlphaWidth = 8
                Case "g"
                    GetAlphaWidth = 9
                Case "h"
                    GetAlphaWidth = 9
                Case "i"
                    GetAlphaWidth = 4
                Case "j"
                    GetAlphaWidth = 6
                Case "k"
                    GetAlphaWidth = 8
                Case "l"
                    GetAlphaWidth = 5
                Case "m"
                    GetAlphaWidth = 10
                Case "n"
                    GetAlphaWidth = 10
                ' "ñ" is narrower than "n" in this table (8 against 10). Measuring a Spanish word
                ' here therefore does not equal measuring the same word with plain n.
                Case "ñ"
                    GetAlphaWidth = 8
                Case "o"
                    GetAlphaWidth = 11
                Case "p"
                    GetAlphaWidth = 10
                Case "q"
                    GetAlphaWidth = 10
                Case "r"
                    GetAlphaWidth = 7
                Case "s"
                    GetAlphaWidth = 9
                Case "t"
                    GetAlphaWidth = 7
                Case "u"
                    GetAlphaWidth = 9
                Case "v"
                    GetAlphaWidth = 9
                Case "w"
                    GetAlphaWidth = 11
                Case "x"
                    GetAlphaWidth = 10
                Case "y"
                    GetAlphaWidth = 10
                Case "z"
                    GetAlphaWidth = 8
                Case "A"
                    GetAlphaWidth = 9
                Case "B"
                    GetAlphaWidth = 9
                Case "C"
                    GetAlphaWidth = 8
                Case "D"
                    GetAlphaWidth = 9
                Case "E"
                    GetAlphaWidth = 7
                Case "F"
                    GetAlphaWidth = 7
                Case "G"
                    GetAlphaWidth = 9
                ' "H" is the widest capital in this table at 12, against 9 in the second table.
                ' "P" (11 against 9) and "S" (10 against 8) are the other capitals whose widths
                ' differ between the tables.
                Case "H"
                    GetAlphaWidth = 12
                Case "I"
                    GetAlphaWidth = 4
                Case "J"
                    GetAlphaWidth = 8
                Case "K"
                    GetAlphaWidth = 9
                Case "L"
                    GetAlphaWidth = 7
                Case "M"
                    GetAlphaWidth = 11
                Case "N"
                    GetAlphaWidth = 10
                Case "Ñ"
                    GetAlphaWidth = 10
                Case "O"
                    GetAlphaWidth = 10
                Case "P"
                    GetAlphaWidth = 11
                Case "Q"
                    GetAlphaWidth = 10
                Case "R"
                    GetAlphaWidth = 9
                Case "S"
                    GetAlphaWidth = 10
                Case "T"
                    GetAlphaWidth = 8
                Case "U"
                    GetAlphaWidth = 9
                Case "V"
                    GetAlphaWidth = 9
                Case "W"
                    GetAlphaWidth = 11
                Case "X"
                    GetAlphaWidth = 11
                Case "Y"
                    GetAlphaWidth = 10
                Case "Z"
                    GetAlphaWidth = 9
                ' The digits 0 to 9 carry the same widths in both tables: 8 each, except "1" at 6
                ' and "4" at 9. A right-aligned number therefore measures the same whichever Type
                ' is passed.
                Case "0"
                    GetAlphaWidth = 8
                Case "1"
                    GetAlphaWidth = 6
                Case "2"
                    GetAlphaWidth = 8
                Case "3"
                    GetAlphaWidth = 8
                Case "4"
                    GetAlphaWidth = 9
                Case "5"
                    GetAlphaWidth = 8
                Case "6"
                    GetAlphaWidth = 8
                Case "7"
                    GetAlphaWidth = 8
                Case "8"
                    GetAlphaWidth = 8
                Case "9"
                    GetAlphaWidth = 8
                Case "."
                    GetAlphaWidth = 4
                Case "-"
                    GetAlphaWidth = 6
                Case "%"
                    GetAlphaWidth = 12
                ' The space is 6 here and 4 in the second table. Each gap between words in a
                ' measured sentence shifts by 2 when the table changes.
                Case " "
                    GetAlphaWidth = 6
                Case ":"
                    GetAlphaWidth = 4
                Case "&"
                    GetAlphaWidth = 9
                Case "["
                    GetAlphaWidth = 6
                Case "]"
                    GetAlphaWidth = 5
                Case "'"
                    GetAlphaWidth = 5
                ' The comma is the only punctuation mark besides the space whose width differs
                ' between the tables: 6 here, 5 in the second table.
                Case ","
                    GetAlphaWidth = 6
                Case "("
                    GetAlphaWidth = 6
                Case ")"
                    GetAlphaWidth = 6
                Case ";"
                    GetAlphaWidth = 5
                Case "/"
                    GetAlphaWidth = 9
                ' ChrW(34) is the double-quote character. It is written as a code so that the
                ' quote does not end the case label's string literal.
                Case ChrW(34)
                    GetAlphaWidth = 5
                Case "?"
                    GetAlphaWidth = 9
                Case "+"
                    GetAlphaWidth = 8
                ' Accented vowels keep the same widths in both tables. Lowercase "í" and capital
                ' "Í" stay at 4 to match the plain "i" and "I".
                Case "á"
                    GetAlphaWidth = 8
                Case "é"
                    GetAlphaWidth = 8
                Case "í"
                    GetAlphaWidth = 4
                Case "ó"
                    GetAlphaWidth = 9
                Case "ú"
                    GetAlphaWidth = 8
                Case "¿"
                    GetAlphaWidth = 8
                Case "Á"
                    GetAlphaWidth = 9
                Case "É"
                    GetAlphaWidth = 8
                Case "Í"
                    GetAlphaWidth = 4
                Case "Ó"
                    GetAlphaWidth = 10
                Case "Ú"
                    GetAlphaWidth = 9
                Case "*"
                    GetAlphaWidth = 7
                Case "!"
                    GetAlphaWidth = 5
                Case "¡"
                    GetAlphaWidth = 5
                Case "="
                    GetAlphaWidth = 6
                Case "$"
                    GetAlphaWidth = 7
                Case "@"
                    GetAlphaWidth = 11
                Case "#"
                    GetAlphaWidth = 7
                Case "_"
                    GetAlphaWidth = 10
                Case "<"
                    GetAlphaWidth = 10
                Case ">"
                    GetAlphaWidth = 10
                Case "←"
                    GetAlphaWidth = 10
                Case "→"
                    GetAlphaWidth = 10
                ' Any character not listed, including the empty string, gets 0 rather than an
                ' error. A caller that sums widths therefore lets unknown glyphs add no space at
                ' all.
                Case Else
                    GetAlphaWidth = 0
            End Select
        Else
            ' The Else branch serves Type 0 and Type 1. It holds the narrower lowercase widths,
            ' with "m" at 12 as the one lowercase letter that is wider here than in the first
            ' table.
            Select Case Ascii
                Case "↓"
                    GetAlphaWidth = 10
                Case "a"
                    GetAlphaWidth = 9
                Case "b"
                    GetAlphaWidth = 9
                Case "c"
                    GetAlphaWidth = 8
                Case "d"
                    GetAlphaWidth = 9
                Case "e"
                    GetAlphaWidth = 8
                Case "f"
                    GetAlphaWidth = 8
                Case "g"
                    GetAlphaWidth = 9
                Case "h"
                    GetAlphaWidth = 9
                Case "i"
                    GetAlphaWidth = 4
                Case "j"
                    GetAlphaWidth = 6
                Case "k"
                    GetAlphaWidth = 8
                Case "l"
                    GetAlphaWidth = 4
                ' Here "m" (12) is wider than "w" (11), unlike the first table, where "m" is 10
                ' and "w" is 11.
                Case "m"
                    GetAlphaWidth = 12
                Case "n"
                    GetAlphaWidth = 8
                Case "ñ"
                    GetAlphaWidth = 8
                Case "o"
                    GetAlphaWidth = 9
                Case "p"
                    GetAlphaWidth = 9
                Case "q"
                    GetAlphaWidth = 9
                ' Lowercase "r" drops from 7 to 6 in this table, and "l" from 5 to 4. "i" and "l"
                ' end up equal at 4.
                Case "r"
                    GetAlphaWidth = 6
                Case "s"
                    GetAlphaWidth = 8
                Case "t"
                    GetAlphaWidth = 7
                Case "u"
                    GetAlphaWidth = 8
                Case "v"
                    GetAlphaWidth = 9
                Case "w"
                    GetAlphaWidth = 11
                Case "x"
                    GetAlphaWidth = 8
                Case "y"
                    GetAlphaWidth = 9
                Case "z"
                    GetAlphaWidth = 8
                Case "A"
                    GetAlphaWidth = 9
                Case "B"
                    GetAlphaWidth = 9
                Case "C"
                    GetAlphaWidth = 8
                Case "D"
                    GetAlphaWidth = 9
                Case "E"
                    GetAlphaWidth = 7
                Case "F"
                    GetAlphaWidth = 7
                Case "G"
                    GetAlphaWidth = 9
                Case "H"
                    GetAlphaWidth = 9
                Case "I"
                    GetAlphaWidth = 4
                Case "J"
                    GetAlphaWidth = 8
                Case "K"
                    GetAlphaWidth = 9
                Case "L"
                    GetAlphaWidth = 7
                Case "M"
                    GetAlphaWidth = 11
                Case "N"
                    GetAlphaWidth = 10
                Case "Ñ"
                    GetAlphaWidth = 10
                Case "O"
                    GetAlphaWidth = 10
                ' "P" is 9 here against 11 in the first table. It is one of only three capitals
                ' whose width depends on Type.
                Case "P"
                    GetAlphaWidth = 9
                Case "Q"
                    GetAlphaWidth = 10
                Case "R"
                    GetAlphaWidth = 9
                ' "S" is 8 here and 10 in the first table.
                Case "S"
                    GetAlphaWidth = 8
                Case "T"
                    GetAlphaWidth = 8
                Case "U"
                    GetAlphaWidth = 9
                Case "V"
                    GetAlphaWidth = 9
                Case "W"
                    GetAlphaWidth = 11
                Case "X"
                    GetAlphaWidth = 11
                Case "Y"
                    GetAlphaWidth = 10
                Case "Z"
                    GetAlphaWidth = 9
                Case "0"
                    GetAlphaWidth = 8
                Case "1"
                    GetAlphaWidth = 6
                Case "2"
                    GetAlphaWidth = 8
                Case "3"
                    GetAlphaWidth = 8
                Case "4"
                    GetAlphaWidth = 9
                Case "5"
                    GetAlphaWidth = 8
                Case "6"
                    GetAlphaWidth = 8
                Case "7"
                    GetAlphaWidth = 8
                Case "8"
                    GetAlphaWidth = 8
                Case "9"
                    GetAlphaWidth = 8
                Case "."
                    GetAlphaWidth = 4
                Case "-"
                    GetAlphaWidth = 6
                Case "%"
                    GetAlphaWidth = 12
                ' The space is 4 in this table, the same as ".", ":" and "i".
                Case " "
                    GetAlphaWidth = 4
                Case ":"
                    GetAlphaWidth = 4
                Case "&"
                    GetAlphaWidth = 9
                Case "["
                    GetAlphaWidth = 6
                Case "]"
                    GetAlphaWidth = 5
                Case "'"
                    GetAlphaWidth = 5
                ' The comma is 5 in this table and 6 in the first.
                Case ","
                    GetAlphaWidth = 5
                Case "("
                    GetAlphaWidth = 6
                Case ")"
                    GetAlphaWidth = 6
                Case ";"
                    GetAlphaWidth = 5
                Case "/"
                    GetAlphaWidth = 9
                ' The double quote is again matched through ChrW(34), with the same width of 5 as
                ' in the first table.
                Case ChrW(34)
                    GetAlphaWidth = 5
                Case "?"
                    GetAlphaWidth = 9
                Case "+"
                    GetAlphaWidth = 8
                Case "á"
                    GetAlphaWidth = 8
                Case "é"
                    GetAlphaWidth = 8
                Case "í"
                    GetAlphaWidth = 4
                Case "ó"
                    GetAlphaWidth = 9
                Case "ú"
                    GetAlphaWidth = 8
                Case "¿"
                    GetAlphaWidth = 8
                Case "Á"
                    GetAlphaWidth = 9
                Case "É"
                    GetAlphaWidth = 8
                Case "Í"
                    GetAlphaWidth = 4
                Case "Ó"
                    GetAlphaWidth = 10
                Case "Ú"
                    GetAlphaWidth = 9
                Case "*"
                    GetAlphaWidth = 7
                Case "!"
                    GetAlphaWidth = 5
                ' The inverted exclamation mark and the plain one share the width 5 in both
                ' tables. Likewise "¿" (8) stays close to "?" (9).
                Case "¡"
                    GetAlphaWidth = 5
                Case "="
                    GetAlphaWidth = 6
                Case "$"
                    GetAlphaWidth = 7
                Case "@"
                    GetAlphaWidth = 11
                Case "#"
                    GetAlphaWidth = 7
                Case "_"
                    GetAlphaWidth = 10
                Case "<"
                    GetAlphaWidth = 10
                Case ">"
                    GetAlphaWidth = 10
                Case "←"
                    GetAlphaWidth = 10
                Case "→"
                    GetAlphaWidth = 10
                ' As in the first table, an unmatched or empty input falls through to 0.
                Case Else
                    GetAlphaWidth = 0
            End Select
        End If
    End Function

End Module

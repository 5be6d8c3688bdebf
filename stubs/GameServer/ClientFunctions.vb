' A stand-in for the few client functions that the linked ByteBuffer.vb calls. The client keeps
' them in big modules that can't be linked alone. These use the same encodings as
' modGeneral.Conv_String/Conv_Uni and modText.ConvertStrToDate. GetExceptionInfo builds the same
' text as the one in modGameLogic.5.vb, but writes it to the console instead of the client's log file.

Imports System.Text

Public Module modClientFunctions

    ''' <summary>Reverses Conv_Uni: "72;105;" gives "Hi".</summary>
    Public Function Conv_String(Message As String) As String
        Dim sUnicode As New StringBuilder()
        For Each number As String In Message.Split(New Char() {" "c, ","c, "."c, ";"c, ControlChars.Tab})
            If number.Trim() <> "" Then sUnicode.Append(ChrW(CInt(number)).ToString())
        Next
        Return sUnicode.ToString()
    End Function

    ''' <summary>Each UTF-16 code followed by ";"; an empty text gives "I miss this.".</summary>
    Public Function Conv_Uni(inx As String) As String
        If inx = Nothing Or inx = "" Then Return "I miss this."
        Dim f As New StringBuilder()
        For i = 0 To inx.Length - 1
            f.Append(AscW(inx(i))).Append(";")
        Next
        Return f.ToString()
    End Function

    ''' <summary>Day/month/year split on "/", or month/day/year when that is out of range.</summary>
    Public Function ConvertStrToDate(Text As String) As Date
        Try
            If String.IsNullOrEmpty(Text) Then Return Nothing
            Dim aReturn() As String = Text.Split("/"c)
            Try
                Return New DateTime(aReturn(2), aReturn(1), aReturn(0))
            Catch ex As ArgumentOutOfRangeException
                Return New DateTime(aReturn(2), aReturn(0), aReturn(1))
            End Try
        Catch ex As IndexOutOfRangeException
        End Try
        Return Nothing
    End Function

    Public Function GetExceptionInfo(ByVal ex As Exception, Optional ByVal SubName As String = "", Optional ByVal showMessage As Boolean = False) As StringBuilder
        Dim sb As New StringBuilder
        sb.Append($"{SubName} - {ex.GetType()} (0x{Runtime.InteropServices.Marshal.GetHRForException(ex):X8}): {ex.Message}{vbNewLine}{ex.StackTrace}{vbNewLine}")
        sb.Append($"{Date.Now:yyyy/MM/dd HH:mm:ss} ")
        Console.Error.WriteLine(sb.ToString())
        Return sb
    End Function

End Module

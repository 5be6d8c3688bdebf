Imports System.Text

Public Class ByteBuffer
    Implements IDisposable

    ''' <summary>
    ''' Holds every byte written so far. Most reads index the snapshot readBuff instead, but
    ''' ReadBytes reads this list directly.
    ''' </summary>
    Private Buff As List(Of Byte)
    ''' <summary>
    ''' Array copy of Buff used by the Read methods. It is refreshed only when buffUpdated is set,
    ''' so repeated reads avoid copying the list each time.
    ''' </summary>
    Private readBuff() As Byte
    ''' <summary>
    ''' Offset of the next unread byte. Read methods advance it only when their peek argument is
    ''' True, and False leaves it unchanged.
    ''' </summary>
    Private readpos As Integer
    ''' <summary>
    ''' Set by each Write method and cleared when readBuff is refreshed. Without it, a read after a
    ''' write would see a stale snapshot.
    ''' </summary>
    Private buffUpdated = False
    Private disposedValue As Boolean = False

    Public Sub New()
        Buff = New List(Of Byte)
        readpos = 0
    End Sub

    Public Function GetReadPos() As Long
        Return readpos
    End Function

    Public Function ToArray() As Byte()
        Return Buff.ToArray()
    End Function

    Public Function Count() As Integer
        Return Buff.Count
    End Function

    ''' <summary>
    ''' Unread bytes. E.g. 10 bytes written and one Integer read leaves 10 - 4 = 6.
    ''' </summary>
    Public Function Length() As Integer
        Return Count() - readpos
    End Function

    ''' <summary>
    ''' Resetting readpos too keeps later reads from starting past the end of the emptied list.
    ''' </summary>
    Public Sub Clear()
        Buff.Clear()
        readpos = 0
    End Sub

    ''' <summary>
    ''' Writes value when sendpacket is True; otherwise it reads into value, replacing it by
    ''' reference. The branch is picked by the runtime type name of value, so for a read the caller
    ''' passes a value of the wanted type, e.g. 0S to get a Short. Value must not be Nothing, and a
    ''' type not listed does nothing.
    ''' </summary>
    Public Sub SPacket(ByRef value As Object, ByVal sendpacket As Boolean)
        Try
            Dim packet As String
            packet = Trim(value.GetType().Name)
            Select Case packet
                Case GetType(Byte()).Name
                    If sendpacket Then
                        Me.WriteBytes(CType(value, Byte()))
                    Else
                        ' A Byte() read takes all unread bytes, so it only fits as the last field.
                        value = Me.ReadBytes(Me.Length(), True)
                    End If


                Case GetType(Byte).Name
                    If sendpacket Then
                        Me.WriteByte(CType(value, Byte))
                    Else
                        value = Me.ReadByte()
                    End If


                Case GetType(Long).Name
                    If sendpacket Then
                        Me.WriteLong(CType(value, Long))
                    Else
                        value = Me.ReadLong()
                    End If


                Case GetType(ULong).Name
                    If sendpacket Then
                        Me.WriteULong(CType(value, ULong))
                    Else
                        value = Me.ReadULong()
                    End If


                Case GetType(Integer).Name
                    If sendpacket Then
                        Me.WriteInteger(CType(value, Integer))
                    Else
                        value = Me.ReadInteger()
                    End If


                Case GetType(UInteger).Name
                    If sendpacket Then
                        Me.WriteUInteger(CType(value, UInteger))
                    Else
                        value = Me.ReadUInteger()
                    End If


                Case GetType(String).Name
                    If sendpacket Then
                        Me.WriteString(CType(value, String))
                    Else
                        value = Me.ReadString()
                    End If


                Case GetType(Boolean).Name
                    If sendpacket Then
                        Me.WriteBoolean(CType(value, Boolean))
                    Else
                        value = Me.ReadBoolean()
                    End If


                Case GetType(Short).Name
                    If sendpacket Then
                        Me.WriteShort(CType(value, Short))
                    Else
                        value = Me.ReadShort()
                    End If


                Case GetType(UShort).Name
                    If sendpacket Then
                        Me.WriteUShort(CType(value, UShort))
                    Else
                        value = Me.ReadUShort()
                    End If


                Case GetType(Vector2).Name
                    If sendpacket Then
                        Me.WriteVector2(CType(value, Vector2))
                    Else
                        value = Me.ReadVector2()
                    End If


            End Select

        Catch ex As Exception
            ' The failure goes to GetExceptionInfo with the type name and is then rethrown to the
            ' caller.
            Call GetExceptionInfo(ex, value.GetType().Name, False)
            Throw
        End Try
    End Sub
    Public Sub WriteBytes(ByVal input() As Byte)
        Buff.AddRange(input)
        buffUpdated = True
    End Sub

    Public Sub WriteShort(ByVal input As Short)
        ' Numbers are written as BitConverter produces them, in the machine's byte order, with no
        ' tags. The reader must ask for the same types in the same order.
        Buff.AddRange(BitConverter.GetBytes(input))
        buffUpdated = True
    End Sub

    Public Sub WriteUShort(ByVal input As UShort)
        Buff.AddRange(BitConverter.GetBytes(input))
        buffUpdated = True
    End Sub

    Public Sub WriteVector2(ByVal input As Vector2)
        If IsNothing(input) = True Then
            input = New Vector2(0, 0)
        End If
        ' ReadVector2 reads these back as two Integers, x first.
        Buff.AddRange(BitConverter.GetBytes(input.x))
        Buff.AddRange(BitConverter.GetBytes(input.y))
        buffUpdated = True
    End Sub

    Public Sub WriteInteger(ByVal input As Integer)
        Buff.AddRange(BitConverter.GetBytes(input))
        buffUpdated = True
    End Sub
    Public Sub WriteUInteger(ByVal input As UInteger)
        Buff.AddRange(BitConverter.GetBytes(input))
        buffUpdated = True
    End Sub

    Public Sub WriteBoolean(ByVal input As Boolean)
        ' Stored as a 2-byte Short holding 0 or 1, not as a single byte. ReadBoolean reads the
        ' first byte and skips both.
        Buff.AddRange(BitConverter.GetBytes(CShort(Convert.ToByte(input))))
        buffUpdated = True
    End Sub

    Public Sub WriteByte(ByVal input As Byte)
        ' Widened to a 2-byte Short, which is why ReadByte and ReadSByte advance readpos by 2.
        Buff.AddRange(BitConverter.GetBytes(CShort(input)))
        buffUpdated = True
    End Sub

    Public Sub WriteSByte(ByVal input As SByte)
        Dim sbyteToByte As Byte
        ' A negative value is stored as 127 plus its magnitude, e.g. -5 becomes 132 and -128
        ' becomes 255. ReadSByte undoes this with 127 - value.
        If input < 0 Then
            sbyteToByte = CShort(Convert.ToByte(CSByte(127)) + Math.Abs(CShort(input)))
        Else
            sbyteToByte = input
        End If
        Buff.AddRange(BitConverter.GetBytes(CShort(sbyteToByte)))
        buffUpdated = True

    End Sub

    Public Sub WriteLong(ByVal input As Long)
        Buff.AddRange(BitConverter.GetBytes(input))
        buffUpdated = True
    End Sub

    Public Sub WriteULong(ByVal input As ULong)
        Buff.AddRange(BitConverter.GetBytes(input))
        buffUpdated = True
    End Sub

    Public Sub WriteUnicodeString(ByVal input As String)
        ' Nothing writes no bytes at all, not even a length.
        If input Is Nothing Then Exit Sub

        ' Unlike WriteString, the text is always converted and no [{U}] marker is added, so
        ' ReadString returns the converted text unchanged.
        input = Conv_Uni(input)

        Buff.AddRange(BitConverter.GetBytes(input.Length))
        Buff.AddRange(ASCIIEncoding.ASCII.GetBytes(input))
        buffUpdated = True
    End Sub

    Public Sub WriteStringArray(ByVal input() As String)
        ' Writes only the strings, each with its own length prefix. No element count is written
        ' here.
        For i = 0 To UBound(input)
            WriteString(input(i))
        Next
    End Sub

    Public Sub WriteDate(ByVal input As Date)
        ' Sent as the text day/month/year with no zero padding. ReadDate parses it back with
        ' ConvertStrToDate.
        WriteString(String.Format("{0}/{1}/{2}", input.Day, input.Month, input.Year))
    End Sub

    Public Sub WriteString(ByVal Input As String)
        Dim unicode As Boolean
        Try
            ' Nothing is treated as empty, so it still goes out as a 4-byte length of zero.
            If String.IsNullOrEmpty(Input) Then Input = ""

            For i As Integer = 1 To Input.Length
                ' Any character above code 127, or any of the listed accented letters, marks the
                ' whole string for Conv_Uni conversion.
                If Asc(Mid(Input, i, 1)) > 127 Then
                    unicode = True
                    Exit For
                End If

                Select Case Mid(Input, i, 1).ToLower
                    Case "ñ", "á", "é", "í", "ó", "ú"
                        unicode = True
                        Exit For
                End Select
            Next

            ' Check for non-english chars
            If unicode Then
                ' The [{U}] prefix tells ReadString to strip it and run Conv_String on the rest.
                Input = "[{U}]" & Conv_Uni(Input)
            End If

            ' Layout is a 4-byte Integer character count followed by one ASCII byte per character.
            ' E.g. "abc" becomes the count 3, then the bytes 61 62 63 in hex.
            Buff.AddRange(BitConverter.GetBytes(Input.Length))
            Buff.AddRange(ASCIIEncoding.ASCII.GetBytes(Input))
            buffUpdated = True

        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown, so the caller carries on.
            MsgBox("WRITESTRING" + GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Public Function ReadByte(Optional ByVal peek As Boolean = True) As Byte

        ' Throws once readpos has reached the end of the data.
        If Buff.Count > readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If
            Dim ret As Byte = readBuff(readpos)
            If peek And Buff.Count > readpos Then
                ' Skips both bytes of the Short that WriteByte stored, and returns the first of
                ' them.
                readpos += 2
            End If
            Return ret

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    Public Function ReadSByte(Optional ByVal peek As Boolean = True) As SByte

        If Buff.Count > readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If
            Dim bytevalue As Byte = readBuff(readpos)

            Dim bytetoSbyte As SByte
            ' Inverse of WriteSByte, e.g. 132 gives 127 - 132 = -5.
            If bytevalue > 127 Then
                bytetoSbyte = 127 - bytevalue
            Else
                bytetoSbyte = bytevalue
            End If

            If peek And Buff.Count > readpos Then
                readpos += 2
            End If
            Return bytetoSbyte

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    Public Function ReadStringArray() As String()

        ' The stored Integer is the upper bound, not the count: 2 yields three strings, and -1
        ' yields an empty array.
        Dim length As Integer = ReadInteger(True)

        ' Each string needs at least its 4-byte length, so a bound the unread bytes cannot hold is
        ' rejected before the array is allocated.
        If length < -1 OrElse length >= (Count() - readpos) \ 4 Then
            Throw New Exception("Byte Buffer Past Limit!")
        End If

        Dim result(length) As String

        For i = 0 To length
            result(i) = ReadString(True)
        Next

        Return result

    End Function

    Public Function ReadDate(Optional ByVal Peek As Boolean = True) As Date

        Return ConvertStrToDate(ReadString(True))

    End Function

    Public Function ReadString(Optional ByVal Peek As Boolean = True) As String
        Dim length As Integer

        ' The length prefix is always consumed, whatever Peek is.
        length = ReadInteger(True)

        Try
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            ' Decodes length bytes at readpos as ASCII. A length past the end of the data makes
            ' GetString throw, which is shown and rethrown below.
            Dim ret As String = ASCIIEncoding.ASCII.GetString(readBuff, readpos, length)

            If Peek And Buff.Count > readpos Then
                ' readpos moves only for a non-empty string, since a zero length has no bytes to
                ' skip.
                If ret.Length > 0 Then
                    readpos += length
                End If
            End If

            If ret.Contains("[{U}]") Then
                ret = Conv_String(Replace(ret, "[{U}]", ""))
            End If

            Return ret

        Catch ex As Exception
            MsgBox("READSTRING" + GetExceptionInfo(ex, "", False).ToString)

            Throw
        End Try
    End Function

    Public Function ReadVector2(Optional ByVal Peek As Boolean = True) As Vector2
        ' Arguments are evaluated left to right, so the first Integer read becomes x.
        Return New Vector2(ReadInteger(Peek), ReadInteger(Peek))
    End Function
    Public Function ReadBytes(ByVal Length As Integer, Optional ByRef Peek As Boolean = True) As Byte()
        Try
            Dim ret() As Byte

            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            ' Copies straight from Buff, not from readBuff, and throws if fewer than Length bytes
            ' remain.
            ret = Buff.GetRange(readpos, Length).ToArray

            If Peek Then
                readpos += Length
            End If

            Return ret

        Catch ex As Exception
            MsgBox("READBYTES" + GetExceptionInfo(ex, "", False).ToString)

            Throw
        End Try
    End Function

    Public Function ReadUShort(Optional ByVal peek As Boolean = True) As UShort

        If Buff.Count > readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            ' The guard only checks that one byte remains. BitConverter itself throws if the 2
            ' bytes needed are not there.
            Dim ret As Integer = BitConverter.ToUInt16(readBuff, readpos)

            If peek And Buff.Count > readpos Then
                readpos += 2
            End If

            Return ret

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    Public Function ReadShort(Optional ByVal peek As Boolean = True) As Short

        If Buff.Count > readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            Dim ret As Integer = BitConverter.ToInt16(readBuff, readpos)

            If peek And Buff.Count > readpos Then
                readpos += 2
            End If

            Return ret

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    Public Function ReadDouble(Optional ByVal peek As Boolean = True) As Double

        If Buff.Count > readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            Dim ret As Double = BitConverter.ToDouble(readBuff, readpos)

            If peek And Buff.Count > readpos Then
                readpos += 8
            End If

            Return ret

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    Public Function ReadInteger(Optional ByVal peek As Boolean = True) As Integer

        If Buff.Count > readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            ' As in the other numeric reads, BitConverter throws if fewer than 4 bytes remain past
            ' readpos.
            Dim ret As Integer = BitConverter.ToInt32(readBuff, readpos)

            If peek And Buff.Count > readpos Then
                readpos += 4
            End If

            Return ret

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function
    Public Function ReadUInteger(Optional ByVal peek As Boolean = True) As UInteger

        If Buff.Count > readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            Dim ret As UInteger = BitConverter.ToUInt32(readBuff, readpos)

            If peek And Buff.Count > readpos Then
                readpos += 4
            End If

            Return ret

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    Public Function ReadBoolean(Optional ByVal peek As Boolean = True) As Boolean

        If Buff.Count > readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If
            ' Only the first byte of the stored Short is tested, and any nonzero value gives True.
            Dim ret As Byte = readBuff(readpos)

            If peek And Buff.Count > readpos Then
                readpos += 2
            End If
            Return Convert.ToBoolean(ret)

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    Public Function ReadLong(Optional ByVal peek As Boolean = True) As Long

        If Buff.Count() >= readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            Dim ret As Long = BitConverter.ToInt64(readBuff, readpos)

            If peek And Buff.Count > readpos Then
                readpos += 8
            End If

            If ret > Long.MaxValue Then
                Return 0
            Else
                Return ret
            End If

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    Public Function ReadULong(Optional ByVal peek As Boolean = True) As Long

        If Buff.Count() >= readpos Then
            If buffUpdated Then
                readBuff = Buff.ToArray
                buffUpdated = False
            End If

            Dim ret As ULong = BitConverter.ToUInt64(readBuff, readpos)

            If peek And Buff.Count > readpos Then
                readpos += 8
            End If

            ' Values above Long.MaxValue cannot fit the Long return type, so they come back as 0.
            If ret > Long.MaxValue Then
                Return 0
            Else
                Return ret
            End If

        Else

            Throw New Exception("Byte Buffer Past Limit!")

        End If
    End Function

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first call clears the list, and only when disposing is True. readpos is reset
        ' on that first call either way, and later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Buff.Clear()
            End If
            Me.readpos = 0
        End If
        Me.disposedValue = True
    End Sub
    'IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class

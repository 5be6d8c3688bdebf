' Part of the stand-in for the game server: the field order of every message the client sends,
' read from its send subs in modClientTCP.vb (the number is the sub's position there), and the
' decoder that prints them. Types: B (a Byte sent as 2 bytes), SB, Bool, I16, U16, I32, U32, I64,
' U64, Str, Uni (a Str holding Conv_Uni codes, shown decoded), V2, Date, Rest (all bytes left,
' e.g. an editor record), N*T (T repeated N times) and (T,T,..) (a group). A field written
' "cond?T name" is read only when cond holds: "" = bytes are left, "f" = field f is True,
' "!f" = f is False, "f=1|2" = f is 1 or 2.

Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Decodes the body of a client message into a Message, given its number and a ByteBuffer
''' positioned after that number. Decode looks up the number's layout string, or reads everything as
''' one raw "data" field when the number is 0 or past the table. It matches each semicolon-separated
''' spec with FieldSpec, reads the value through ReadValue, stores it in Fields under its name and
''' appends "name=value" to Line. A condition can only test fields that appear earlier in the same
''' layout, because Holds reads them back through the Item property. Complete is set only when every
''' spec has been read, and leftover bytes are then noted on Line. Any exception stops decoding: the
''' fields read so far are kept, and Line ends with a "cut short" note.
''' </summary>
Public Class Message
    Public Number As Integer
    Public Name As String
    Public Complete As Boolean
    Public ReadOnly Fields As New Dictionary(Of String, Object)
    Public ReadOnly Line As New StringBuilder

    Default Public ReadOnly Property Item(field As String) As Object
        Get
            Dim value As Object = Nothing
            Fields.TryGetValue(field, value)
            Return value
        End Get
    End Property
End Class

Public Module modLayouts

    Private Const ClientInfo As String = "B language; Str version; U16 gameVersion; B infoFlag"

    ' Index = message number.
    Private ReadOnly Layouts As String() = {
        "",
        "Str name; Str password; Str rePassword; Str email; Bool terms; B language; Str region",
        ClientInfo & "; Str username; Str password; Bool steam; Str region",
        "Str name; B sex; B class; U16 sprite; U16 hair; U16 hairTint; Str lang",
        "?B slot; ?Str lang; ?Bool steam",
        "Uni text; B channel",
        "I32 count; I32 pos; B fail; I32 time",
        "U16 invSlot; Bool invType; B target; B targetType",
        "Str text",
        "B dir; Bool force; V2 pos; Str speed; B check",
        "B dir",
        "B invSlot",
        "B attacking; B selected; ?B comboCount",
        "64*I32 keys",
        "Str name",
        "Str name",
        "Str name",
        "B task; I32 var1; Str var2",
        ClientInfo & "; Str username; Str password; Str newPassword",
        "B type; Str message; B invItem; U16 cashInvItem",
        "B revision; Bool steam",
        "Rest map",
        "Bool needMap",
        "Bool multiLoot",
        "B invSlot; I64 value",
        "",
        "Str name; Str report",
        "",
        "B invSlot; B targetSlot",
        "",
        "U16 id; Rest item",
        "I32 id; Rest npc",
        "I32 id; Rest shop",
        "I32 id; Rest spell",
        "",
        "",
        "",
        "B type; U16 target; U16 x; U16 y",
        "Date from; Date to",
        "Str command; U16 emoji; Str variable",
        "U16 interface; B button; I32 intValue; U16 ushValue; Str strValue",
        "",
        "B slot; B element; B dir; B mapNpc; B projectile",
        "V2 pos; I32 npc; B invSlot",
        "U16 oldSlot; U16 newSlot; B type",
        "I32 id; Rest resource",
        "",
        "Bool cash; B slot",
        "I32 item; I32 amount",
        "B stat; Bool isCharacter; I32 value; !isCharacter?B profession",
        "I32 id; Rest animation",
        "",
        "B slot; Bool add; add?B invSlot; add?U16 amount; add?U32 price",
        "Bool shop; Bool forge",
        "Bool cash; U16 shopSlot; I32 quantity; U16 freeSlot",
        "B invSlot; U32 amount",
        "B oldSlot; B newSlot",
        "B invSlot; I64 amount; Bool cash",
        "U16 bankSlot; I64 amount",
        "",
        "B x; B y",
        "U16 target",
        "",
        "",
        "B invSlot; I64 amount; Bool skull",
        "",
        "B slot; Str lang; Bool steam",
        "B slot",
        "B slot",
        "Bool raise",
        "B oldSlot; B newSlot",
        "SB index; B type; U16 slot",
        "",
        "I32 id; Rest quest",
        "B value",
        "Str name; Uni text",
        "U16 target",
        "B type; Bool accept",
        "",
        "B value",
        "I32 id; Str name; I32 damage; I32 pic; I32 range; I32 speed; I32 animation; Bool light; 5*I32 int",
        "B selected; B dir; B spellSlot",
        "I32 id; Rest moral",
        "U16 editor",
        "I32 id; Rest card",
        "U16 type",
        "I32 id; Rest crafting",
        "U16 crafting; U16 value",
        "",
        "B index",
        "",
        "B mode; B dir; B depth; B spellSlot",
        "I64 victim; I64 type",
        "U16 id; Str name; I64 depth; 10*(U16,I64,U16) items",
        "I32 orderId; I32 result; I64 steamId; Bool failed",
        "I32 id; Rest condition",
        "Bool isCondition; B choice; isCondition?Str textCode; B dialogType; U16 lineX; B lineY",
        "Bool click; B x; B y",
        "B info",
        "U16 line",
        "100*Str vars",
        "I32 id; Rest puzzle",
        "3*U16 combo",
        "",
        "I32 map",
        "",
        "U16 invSlot",
        "U16 index; B x; B y",
        "Str name; U16 target",
        "B action; action=1?Str name; action=0|2|3?B index",
        "B type; I64 amount",
        "Str code; Bool waiting",
        "Bool open",
        "Bool add; U16 award",
        "B minigame; B menu",
        "B type; I32 one; I32 two",
        "B timer",
        "",
        ClientInfo & "; Str email",
        ClientInfo & "; Str email",
        "Str name; U16 invSlot"}

    Private ReadOnly FieldSpec As New Regex("^(?:(?<cond>[!\w=|]*)\?)?(?:(?<n>\d+)\*)?(?<type>\([^)]*\)|\w+)\s+(?<name>\w+)$")

    ''' <summary>Reads the fields of message body (the number already read) and builds its line.</summary>
    Public Function Decode(number As Integer, buffer As ByteBuffer) As Message
        Dim m As New Message With {.Number = number, .Name = [Enum].GetName(GetType(ClientPackets), number)}
        m.Line.Append($"#{number} {If(m.Name, "(unknown)")}")
        Try
            Dim layout = If(number > 0 AndAlso number < Layouts.Length, Layouts(number), "Rest data")
            For Each spec In layout.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim f = FieldSpec.Match(spec.Trim())
                If f.Groups("cond").Success AndAlso Not Holds(f.Groups("cond").Value, m, buffer) Then Continue For
                Dim count = If(f.Groups("n").Success, CInt(f.Groups("n").Value), 0)
                Dim value As Object
                If count = 0 Then
                    value = ReadValue(f.Groups("type").Value, buffer)
                Else
                    Dim list As New List(Of Object)
                    For i = 1 To count
                        list.Add(ReadValue(f.Groups("type").Value, buffer))
                    Next
                    value = list
                End If
                m.Fields(f.Groups("name").Value) = value
                m.Line.Append($" {f.Groups("name").Value}={Show(value)}")
            Next
            m.Complete = True
            If buffer.Length() > 0 Then m.Line.Append($" (+{buffer.Length()} bytes)")
        Catch ex As Exception
            m.Line.Append($" (cut short: {ex.Message})")
        End Try
        Return m
    End Function

    Private Function Holds(cond As String, m As Message, buffer As ByteBuffer) As Boolean
        If cond = "" Then Return buffer.Length() > 0
        If cond.StartsWith("!") Then Return Not CBool(m(cond.Substring(1)))
        Dim eq = cond.IndexOf("="c)
        If eq < 0 Then Return CBool(m(cond))
        Return cond.Substring(eq + 1).Split("|"c).Contains(CStr(m(cond.Substring(0, eq))))
    End Function

    Private Function ReadValue(type As String, buffer As ByteBuffer) As Object
        If type.StartsWith("(") Then
            Dim group As New List(Of Object)
            For Each part In type.Trim("("c, ")"c).Split(","c)
                group.Add(ReadValue(part.Trim(), buffer))
            Next
            Return group
        End If
        Select Case type
            Case "B" : Return buffer.ReadByte()
            Case "SB" : Return buffer.ReadSByte()
            Case "Bool" : Return buffer.ReadBoolean()
            Case "I16" : Return buffer.ReadShort()
            Case "U16" : Return CInt(buffer.ReadShort()) And &HFFFF
            Case "I32" : Return buffer.ReadInteger()
            Case "U32" : Return buffer.ReadUInteger()
            Case "I64" : Return buffer.ReadLong()
            Case "U64" : Return buffer.ReadULong()
            Case "Str" : Return SafeString(buffer)
            Case "Uni"
                Dim codes = SafeString(buffer)
                Try
                    Return Conv_String(codes)
                Catch ex As Exception
                    Return codes ' not a list of codes (Conv_Uni sends "I miss this." for an empty text)
                End Try
            Case "V2" : Return buffer.ReadVector2()
            Case "Date" : Return buffer.ReadDate()
            Case "Rest" : Return buffer.ReadBytes(buffer.Length())
            Case Else : Throw New ArgumentException("unknown field type " & type)
        End Select
    End Function

    ' ReadString shows a message box when the length runs past the end, so that is checked first.
    Private Function SafeString(buffer As ByteBuffer) As String
        Dim length = buffer.ReadInteger(False)
        If length < 0 OrElse length > buffer.Length() - 4 Then Throw New InvalidOperationException("string runs past the end")
        Return buffer.ReadString()
    End Function

    Private Function Show(value As Object) As String
        If TypeOf value Is String Then Return """" & CStr(value) & """"
        If TypeOf value Is Vector2 Then Return $"({CType(value, Vector2).x},{CType(value, Vector2).y})"
        If TypeOf value Is Date Then Return CDate(value).ToString("d/M/yyyy")
        If TypeOf value Is Byte() Then Return $"<{CType(value, Byte()).Length} bytes>"
        If TypeOf value Is List(Of Object) Then
            Return "[" & String.Join(",", CType(value, List(Of Object)).Select(Function(v) Show(v))) & "]"
        End If
        Return CStr(value)
    End Function

End Module

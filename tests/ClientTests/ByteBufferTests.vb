Imports Xunit
Imports ORPGClient

Public Class ByteBufferTests
    <Fact>
    Public Sub RoundTripsTheTypesTheProtocolWrites()
        Dim buffer As New ByteBuffer
        buffer.WriteInteger(-123456)
        ' 9876543210 is beyond the Integer range, so this value checks the full Long width.
        buffer.WriteLong(9876543210)
        buffer.WriteByte(200)
        buffer.WriteBoolean(True)
        buffer.WriteString("hola mundo")
        buffer.WriteShort(-300)
        buffer.WriteUShort(40000)

        ' The written bytes go into a second buffer and are read back in the order they were
        ' written; each read consumes its bytes, so Length ends at 0.
        Dim reader As New ByteBuffer
        reader.WriteBytes(buffer.ToArray())
        Assert.Equal(-123456, reader.ReadInteger())
        Assert.Equal(9876543210L, reader.ReadLong())
        Assert.Equal(CByte(200), reader.ReadByte())
        Assert.True(reader.ReadBoolean())
        Assert.Equal("hola mundo", reader.ReadString())
        Assert.Equal(CShort(-300), reader.ReadShort())
        Assert.Equal(40000US, reader.ReadUShort())
        Assert.Equal(0, reader.Length())
    End Sub
End Class

Imports TorvaRia

Public Class PacketTests

    <Fact>
    Public Sub ReadsBigEndianFieldsAndZeroTerminatedStringsInOrder()
        Dim p As New Packet(12)
        Dim bytes() As Byte = {&H12, &H34, &H0, &H0, &H1, &H2, &H41, &H42, &H0, &H43, &H7, &HFF}
        Array.Copy(bytes, p.data, bytes.Length)

        Assert.Equal(CUShort(&H1234), p.ReadU16())
        Assert.Equal(258UI, p.ReadU32())
        Assert.Equal("AB", p.ReadString(4))
        Assert.Equal(CByte(7), p.ReadByte())
        Assert.Equal(CByte(&HFF), p.ReadByte())
        Assert.Throws(Of IndexOutOfRangeException)(Function() p.ReadByte())
    End Sub

End Class

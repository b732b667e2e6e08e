Public Class ZlibTests

    Private Shared ReadOnly Abc As Byte() = Text.Encoding.ASCII.GetBytes("abc")

    <Fact>
    Public Sub ZlibNativeChecksumsAndRoundTrip()
        Assert.Equal(&H352441C2L, ZlibNative.crc32(0, Abc, 3))
        Assert.Equal(&H24D0127L, ZlibNative.adler32(1, Abc, 3))

        Dim sample = Text.Encoding.ASCII.GetBytes(StrDup(20, "abcabc"))
        Dim packed(200) As Byte, packedLen As Integer = 201
        Assert.Equal(0, ZlibNative.compress2(packed, packedLen, sample, sample.Length, 9))
        Assert.InRange(packedLen, 1, sample.Length - 1)
        Dim plain(sample.Length + 9) As Byte, plainLen As Integer = plain.Length
        Assert.Equal(0, ZlibNative.uncompress(plain, plainLen, packed, packedLen))
        Assert.Equal(sample.Length, plainLen)
        Assert.Equal(sample, plain.Take(plainLen).ToArray())
    End Sub

    <Fact>
    Public Sub GZipStringsRoundTrip()
        Dim sample = StrDup(30, "Sch" & ChrW(246) & "n " & ChrW(255) & ChrW(128) & " ") & ChrW(0)
        Dim packed = GZip.CompressString(sample)
        Assert.InRange(packed.Length, 1, sample.Length - 1)
        Assert.Equal(sample, GZip.DecompressString(packed, sample.Length))
    End Sub

End Class

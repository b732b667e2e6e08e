''' <summary>
''' Checks that GZip compresses a string with bytes 00, 80, F6 and FF into fewer bytes and restores
''' it given its length.
''' </summary>
Public Class ZlibTests

    <Fact>
    Public Sub GZipStringsRoundTrip()
        Dim sample = StrDup(30, "Sch" & ChrW(246) & "n " & ChrW(255) & ChrW(128) & " ") & ChrW(0)
        Dim packed = GZip.CompressString(sample)
        Assert.InRange(packed.Length, 1, sample.Length - 1)
        Assert.Equal(sample, GZip.DecompressString(packed, sample.Length))
    End Sub

End Class

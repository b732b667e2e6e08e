''' <summary>
''' Compresses and decompresses strings with zlib, mapping each character to one byte through Latin1
''' so bytes and text convert both ways. The compressed string stores no length, so callers must
''' keep the original length for DecompressString.
''' </summary>
Module GZip
    Private Declare Function compress2 Lib "zlib.dll" _
    (ByVal dest As Byte(), ByRef destLen As Integer, _
    ByVal src As Byte(), ByVal srcLen As Integer, _
    ByVal level As Integer) As Integer

    Private Declare Function uncompress Lib "zlib.dll" _
            (ByVal dest As Byte(), ByRef destLen As Integer, _
            ByVal src As Byte(), ByVal srcLen As Integer) _
            As Integer

    ' The strings hold one byte a character, with character codes 0 to 255.
    Private ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)

    Public Function CompressString(ByVal src As String) As String

        Dim dstLen, srcLen As Integer
        Dim DestVar As Byte()

        srcLen = Len(src)

        ' Room for the source plus 1% plus 12 bytes; 1000 characters give 1022.
        DestVar = New Byte(CInt(srcLen + srcLen * 0.01 + 12) - 1) {}

        dstLen = DestVar.Length
        ' dstLen goes in as buffer size and returns, by reference, the compressed length at level
        ' 5.
        compress2(DestVar, dstLen, Latin1.GetBytes(src & ""), srcLen, 5)

        Return Latin1.GetString(DestVar, 0, dstLen)

    End Function

    Public Function DecompressString(ByVal src As String, _
                                     ByVal OrigSize As Integer) As String

        Dim DestVar As Byte()
        Dim dstLen As Integer = OrigSize

        ' OrigSize must be zero or more, because a negative count makes the array's size throw.
        DestVar = New Byte(OrigSize - 1) {}

        ' dstLen starts at OrigSize and comes back as the bytes produced.
        uncompress(DestVar, dstLen, Latin1.GetBytes(src & ""), Len(src))

        Return Latin1.GetString(DestVar, 0, dstLen)

    End Function
End Module

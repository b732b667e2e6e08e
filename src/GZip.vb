Module GZip
    ''' <summary>
    ''' destLen is passed by reference so zlib can read the buffer capacity and write back the
    ''' length it produced.
    ''' </summary>
    Private Declare Function compress2 Lib "zlib.dll" _
    (ByVal dest As Byte(), ByRef destLen As Integer, _
    ByVal src As Byte(), ByVal srcLen As Integer, _
    ByVal level As Integer) As Integer

    Private Declare Function uncompress Lib "zlib.dll" _
            (ByVal dest As Byte(), ByRef destLen As Integer, _
            ByVal src As Byte(), ByVal srcLen As Integer) _
            As Integer

    Public Function CompressString(ByVal src As String) As String

        Dim dstLen, srcLen As Integer
        Dim DestVarPtr, SrcVarPtr As IntPtr
        Dim DestVar, SrcDest As String

        ' Len returns 0 for Nothing, so a missing string is sized like an empty one.
        srcLen = Len(src)

        ' Capacity is the input length plus 1% plus 12, so 1000 characters gives 1022 and an empty
        ' string gives 12.
        DestVar = New String(vbNullChar, CInt(srcLen + srcLen * 0.01 + 12))

        dstLen = DestVar.Length
        SrcVarPtr = Runtime.InteropServices.Marshal.StringToBSTR(src)
        DestVarPtr = Runtime.InteropServices.Marshal.StringToBSTR(DestVar)

        SrcDest = Runtime.InteropServices.Marshal.PtrToStringBSTR(DestVarPtr)

        Return Left(SrcDest, dstLen)

    End Function

    Public Function DecompressString(ByVal src As String, _
                                     ByVal OrigSize As Integer) As String

        Dim DestVar, SrcDest As String
        Dim DestVarPtr, SrcVarPtr As IntPtr

        ' OrigSize must be zero or more, because a negative count makes the String constructor
        ' throw.
        DestVar = New String(vbNullChar, OrigSize)

        SrcVarPtr = Runtime.InteropServices.Marshal.StringToBSTR(src)
        DestVarPtr = Runtime.InteropServices.Marshal.StringToBSTR(DestVar)

        SrcDest = Runtime.InteropServices.Marshal.PtrToStringBSTR(DestVarPtr)

        Return Left(SrcDest, OrigSize)

    End Function
End Module

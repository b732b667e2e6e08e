''' <summary>
''' Declares zlib.dll's compress2, uncompress, crc32 and adler32 for use with byte arrays.
''' </summary>
Public Class ZlibNative

    ''' <summary>
    ''' destLen goes in as the dest buffer capacity and comes back as the written length; zero
    ''' return means success.
    ''' </summary>
    Public Declare Function compress2 Lib "zlib.dll" _
  (ByVal dest As Byte(), ByRef destLen As Integer, _
  ByVal src As Byte(), ByVal srcLen As Integer, _
  ByVal level As Integer) As Integer

    Public Declare Function uncompress Lib "zlib.dll" _
     (ByVal dest As Byte(), ByRef destLen As Integer, _
     ByVal src As Byte(), ByVal srcLen As Integer) _
     As Integer

    ''' <summary>
    ''' Pass the previous result as crc to continue a running checksum.
    ''' </summary>
    Public Declare Function crc32 Lib "zlib.dll" _
        (ByVal crc As Integer, _
         ByVal src As Byte(), ByVal srcLen As Integer) _
        As UInteger

    Public Declare Function adler32 Lib "zlib.dll" _
        (ByVal crc As Integer, _
         ByVal src As Byte(), ByVal srcLen As Integer) _
        As UInteger

End Class

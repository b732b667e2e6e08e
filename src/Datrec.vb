''' <summary>
''' Groups a file name, start position, size, status text and untyped tag.
''' </summary>
Public Class datrec
    Public FileName As String
    Public StartPosition As Long
    Public Size As Long
    Public Status As String
    Public Tag As Object

End Class

''' <summary>
''' The built program, or another real .NET assembly, read as the program reads it.
''' </summary>
Module OwnImage
    Function Read(Optional ByVal bytes As Byte() = Nothing, Optional ByVal fileName As String = Nothing) As HHHHH156
        Dim reader As New HHHHH156()
        reader.FileName = If(fileName, GetType(HHHHH156).Assembly.Location)
        reader.HHHHH259 = If(bytes, IO.File.ReadAllBytes(reader.FileName))
        reader.HHHHHH44()
        Return reader
    End Function
End Module

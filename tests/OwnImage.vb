''' <summary>
''' The built program, the real .NET assembly that the tests read.
''' </summary>
Module OwnImage
    Function Read(Optional ByVal bytes As Byte() = Nothing) As HHHHH156
        Dim reader As New HHHHH156()
        reader.FileName = GetType(HHHHH156).Assembly.Location
        reader.HHHHH259 = If(bytes, IO.File.ReadAllBytes(reader.FileName))
        reader.HHHHHH44()
        Return reader
    End Function
End Module

''' <summary>
''' The built program, or another real .NET assembly, read as the program reads it.
''' </summary>
Module OwnImage
    Function Read(Optional ByVal bytes As Byte() = Nothing, Optional ByVal fileName As String = Nothing) As AssemblyReader
        Dim reader As New AssemblyReader()
        reader.FileName = If(fileName, GetType(AssemblyReader).Assembly.Location)
        reader.Image = If(bytes, IO.File.ReadAllBytes(reader.FileName))
        reader.ParseImage()
        Return reader
    End Function
End Module

Public Class ReaderTests
    Private Shared ReadOnly ShowMessageToken As Integer = GetType(CustomScrollableMessageBox).GetMethod("ShowMessage").MetadataToken

    <Fact>
    Public Sub ReadsTypesParametersBodiesAndLiteralsOfAnAssembly()
        Dim reader = OwnImage.Read()

        Assert.Equal("HHHHH156.HHHHH245", reader.HHHHH302(GetType(HHHHH156.HHHHH245).MetadataToken))
        Assert.Equal("message, caption", reader.HHHHH305(ShowMessageToken))
        Dim literal = reader.HHHHH301.First(Function(entry) entry.Value = "OK")
        Assert.Equal(&H70, literal.Key >> 24)
        Assert.False(reader.HHHHH273)

        Dim semantics = reader.HHHHH289.Count
        reader.HHHHHH44()
        Assert.Equal(semantics, reader.HHHHH289.Count)
    End Sub

    <Fact>
    Public Sub StoresEachMethodBodyWithItsHeader()
        Dim reader = OwnImage.Read()
        Dim [module] = GetType(HHHHH156).Assembly.ManifestModule

        Dim tiny = 0, fat = 0
        For Each entry In reader.HHHHH300
            Dim il = [module].ResolveMethod(entry.Key).GetMethodBody().GetILAsByteArray()
            Dim header = entry.Value.Length - il.Length
            Assert.Equal(il, entry.Value.Skip(header).ToArray())
            Assert.Equal(If(header = 1, 2, 3), entry.Value(0) And 3)
            If header = 1 Then tiny += 1 Else fat += 1
        Next
        Assert.True(tiny > 0 AndAlso fat > 0)
    End Sub

    <Fact>
    Public Sub ReadingALiteralAgainKeepsOneEntry()
        Dim reader = OwnImage.Read()
        Dim count = reader.HHHHH301.Count

        reader.HHHHHH37(reader.HHHHH300(ShowMessageToken))

        Assert.Equal(count, reader.HHHHH301.Count)
    End Sub

    <Fact>
    Public Sub TheLastTypeAndTheLastMethodKeepTheirMembers()
        Dim reader = OwnImage.Read()
        Dim all = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly
        Dim types = GetType(HHHHH156).Assembly.GetTypes()

        Dim lastType = types.Single(Function(t) t.MetadataToken = reader.HHHHHH30(2, reader.HHHHH281.Count))
        Assert.Equal(lastType.Name, reader.HHHHH302(lastType.GetFields(all).First().MetadataToken))
        Dim lastMethod = types.SelectMany(Function(t) t.GetMethods(all)).Single(Function(m) m.MetadataToken = reader.HHHHHH30(6, reader.HHHHH283.Count))
        Assert.Equal(String.Join(", ", lastMethod.GetParameters().Select(Function(p) p.Name)), reader.HHHHH305(lastMethod.MetadataToken))
    End Sub

    <Fact>
    Public Sub MethodsOfWideHeapsGetTheirParameters()
        Dim reader = OwnImage.Read(fileName:=GetType(Uri).Assembly.Location)

        Assert.Equal("uriString", reader.HHHHH305(GetType(Uri).GetConstructor({GetType(String)}).MetadataToken))
    End Sub

    <Fact>
    Public Sub NameIndexesAbove32767AreReadUnsigned()
        Dim reader = OwnImage.Read(fileName:=GetType(Microsoft.VisualBasic.Constants).Assembly.Location)

        Assert.Equal("Microsoft.VisualBasic.ApplicationServices.AssemblyInfo", reader.HHHHH302(GetType(Microsoft.VisualBasic.ApplicationServices.AssemblyInfo).MetadataToken))
    End Sub

    <Theory>
    <InlineData("System.Threading.Tasks.Dataflow.dll")>
    <InlineData("System.Xaml.dll")>
    Public Sub FieldLayoutAndExportedTypeRowsAreSkippedBeforeTheNestedClasses(ByVal fileName As String)
        Dim path = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Object).Assembly.Location), fileName)
        Dim nested = Reflection.Assembly.LoadFile(path).GetTypes().First(Function(t) t.IsNested AndAlso Not t.DeclaringType.IsNested)

        Dim rows = MainForm.BuildRows(OwnImage.Read(fileName:=path))

        Assert.StartsWith("02  " & nested.DeclaringType.Name & "." & nested.Name & "|", rows.Single(Function(row) row.EndsWith("=" & nested.MetadataToken)))
    End Sub

    <Fact>
    Public Sub APeWithoutACliHeaderLeavesTheListsEmpty()
        Dim bytes = IO.File.ReadAllBytes(GetType(HHHHH156).Assembly.Location)
        Dim cliSize = BitConverter.ToInt32(bytes, 60) + 24 + 208 + 4
        Array.Clear(bytes, cliSize, 4)

        Dim reader = OwnImage.Read(bytes)

        Assert.Empty(reader.HHHHH281)
        Assert.Empty(reader.HHHHH283)
        Assert.Empty(reader.HHHHH302)
    End Sub

    <Fact>
    Public Sub AMetadataRootWithoutItsSignatureHasNoStreams()
        Dim reader = OwnImage.Read()

        Assert.Empty(reader.HHHHHH20(0))
    End Sub

    <Fact>
    Public Sub WithNoBytesTheDictionariesAreOnlyCleared()
        Dim reader As New HHHHH156()
        reader.HHHHH302.Add(1, "left over")

        reader.HHHHHH44()

        Assert.Empty(reader.HHHHH302)
        Assert.Null(reader.HHHHH281)
    End Sub

    <Theory>
    <InlineData("lib.DLL", True)>
    <InlineData("app.exe", False)>
    Public Sub ADllIsToldByItsExtension(ByVal fileName As String, ByVal isDll As Boolean)
        Dim reader As New HHHHH156()
        reader.FileName = fileName
        reader.HHHHH259 = IO.File.ReadAllBytes(GetType(HHHHH156).Assembly.Location)

        reader.HHHHHH44()

        Assert.Equal(isDll, reader.HHHHH273)
    End Sub

    <Fact>
    Public Sub FlagDecodersKeepTheLowThreeBitsAndReadTheRest()
        Dim method As New HHHHH156.HHHHH242(&H86)
        Assert.True(method.HHHHH514)
        Assert.True(method.HHHHH518)

        Dim type As New HHHHH156.HHHHH243(&H100081UI)
        Assert.True(type.HHHHH521)
        Assert.True(type.HHHHH533)
        Assert.True(type.HHHHH538)

        Dim field As New HHHHH156.HHHHH244(&H9416)
        Assert.True(field.HHHHH547)
        Assert.True(field.HHHHH548)
        Assert.True(field.HHHHH556)
        Assert.True(field.HHHHH553)
        Assert.True(field.HHHHH554)
        Assert.False(field.HHHHH555)
    End Sub
End Class

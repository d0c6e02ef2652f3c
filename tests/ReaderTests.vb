''' <summary>
''' Exercises AssemblyReader against real images: the program's own, framework assemblies from the
''' runtime folder, and a copy with its CLI header removed. Each test parses through OwnImage or by
''' calling ParseImage directly. Most expectations come from reflection, looked up by the same
''' metadata tokens the reader uses as dictionary keys.
''' </summary>
Public Class ReaderTests
    Private Shared ReadOnly ShowMessageToken As Integer = GetType(CustomScrollableMessageBox).GetMethod("ShowMessage").MetadataToken

    <Fact>
    Public Sub ReadsTypesParametersBodiesAndLiteralsOfAnAssembly()
        Dim reader = OwnImage.Read()

        Assert.Equal("AssemblyReader.TableRow", reader.TypeNames(GetType(AssemblyReader.TableRow).MetadataToken))
        Assert.Equal("message, caption", reader.ParamNames(ShowMessageToken))
        Dim literal = reader.Literals.First(Function(entry) entry.Value = "OK")
        ' A string literal's key is a user-string token, whose top byte is &H70.
        Assert.Equal(&H70, literal.Key >> 24)
        Assert.False(reader.IsDll)

        Dim semantics = reader.MethodSemantics.Count
        ' Parsing a second time must give the same count, so ParseImage starts from cleared
        ' collections instead of appending.
        reader.ParseImage()
        Assert.Equal(semantics, reader.MethodSemantics.Count)
    End Sub

    <Fact>
    Public Sub StoresEachMethodBodyWithItsHeader()
        Dim reader = OwnImage.Read()
        Dim [module] = GetType(AssemblyReader).Assembly.ManifestModule

        Dim tiny = 0, fat = 0
        For Each entry In reader.MethodBodies
            Dim il = [module].ResolveMethod(entry.Key).GetMethodBody().GetILAsByteArray()
            ' Each stored body is its header followed by the IL that reflection returns, so the
            ' header length is the difference: 1 byte means a tiny header, and anything more means
            ' a fat one.
            Dim header = entry.Value.Length - il.Length
            Assert.Equal(il, entry.Value.Skip(header).ToArray())
            ' The low two bits of the first header byte are 2 for a tiny header and 3 for a fat
            ' one.
            Assert.Equal(If(header = 1, 2, 3), entry.Value(0) And 3)
            If header = 1 Then tiny += 1 Else fat += 1
        Next
        ' Both header kinds must occur, so each form of body reading is covered.
        Assert.True(tiny > 0 AndAlso fat > 0)
    End Sub

    <Fact>
    Public Sub ReadingALiteralAgainKeepsOneEntry()
        Dim reader = OwnImage.Read()
        Dim count = reader.Literals.Count

        ' Literals are keyed by token, so reading the same body's literals again finds the same
        ' keys and adds nothing.
        reader.ReadLiterals(reader.MethodBodies(ShowMessageToken))

        Assert.Equal(count, reader.Literals.Count)
    End Sub

    <Fact>
    Public Sub TheLastTypeAndTheLastMethodKeepTheirMembers()
        Dim reader = OwnImage.Read()
        Dim all = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly
        Dim types = GetType(AssemblyReader).Assembly.GetTypes()

        ' The last TypeDef and the last MethodDef own members up to the end of the Field and Param
        ' tables, since no following row marks where their run ends.
        Dim lastType = types.Single(Function(t) t.MetadataToken = reader.MakeToken(2, reader.TypeDefs.Count))
        Assert.Equal(lastType.Name, reader.TypeNames(lastType.GetFields(all).First().MetadataToken))
        Dim lastMethod = types.SelectMany(Function(t) t.GetMethods(all)).Single(Function(m) m.MetadataToken = reader.MakeToken(6, reader.Methods.Count))
        Assert.Equal(String.Join(", ", lastMethod.GetParameters().Select(Function(p) p.Name)), reader.ParamNames(lastMethod.MetadataToken))
    End Sub

    <Fact>
    Public Sub MethodsOfWideHeapsGetTheirParameters()
        Dim reader = OwnImage.Read(fileName:=GetType(Uri).Assembly.Location)

        ' Uri's constructor taking one String must report its single parameter name.
        Assert.Equal("uriString", reader.ParamNames(GetType(Uri).GetConstructor({GetType(String)}).MetadataToken))
    End Sub

    <Fact>
    Public Sub NameIndexesAbove32767AreReadUnsigned()
        Dim reader = OwnImage.Read(fileName:=GetType(Microsoft.VisualBasic.Constants).Assembly.Location)

        ' An index read as a signed 16-bit value would turn &H8000 into -32768 and point before
        ' the heap; read unsigned, it stays 32768.
        Assert.Equal("Microsoft.VisualBasic.ApplicationServices.AssemblyInfo", reader.TypeNames(GetType(Microsoft.VisualBasic.ApplicationServices.AssemblyInfo).MetadataToken))
    End Sub

    <Theory>
    <InlineData("System.Threading.Tasks.Dataflow.dll")>
    <InlineData("System.Xaml.dll")>
    Public Sub FieldLayoutAndExportedTypeRowsAreSkippedBeforeTheNestedClasses(ByVal fileName As String)
        ' Framework assemblies are taken from the folder holding the core library.
        Dim path = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Object).Assembly.Location), fileName)
        ' Picks the first type nested one level deep, whose declaring type is top-level.
        Dim nested = Reflection.Assembly.LoadFile(path).GetTypes().First(Function(t) t.IsNested AndAlso Not t.DeclaringType.IsNested)

        Dim rows = MainForm.BuildRows(OwnImage.Read(fileName:=path))

        ' The row must show it as Outer.Inner, which needs the NestedClass rows to be found past
        ' the FieldLayout and ExportedType tables.
        Assert.StartsWith("02  " & nested.DeclaringType.Name & "." & nested.Name & "|", rows.Single(Function(row) row.EndsWith("=" & nested.MetadataToken)))
    End Sub

    <Fact>
    Public Sub APeWithoutACliHeaderLeavesTheListsEmpty()
        Dim bytes = IO.File.ReadAllBytes(GetType(AssemblyReader).Assembly.Location)
        ' The value at offset 60 locates the PE signature. Adding 24 skips the signature and COFF
        ' header, 208 reaches the CLI header's data directory in a PE32 optional header, and 4
        ' more reaches its size field. For example, &H80 clears bytes &H16C to &H16F.
        Dim cliSize = BitConverter.ToInt32(bytes, 60) + 24 + 208 + 4
        Array.Clear(bytes, cliSize, 4)

        Dim reader = OwnImage.Read(bytes)

        ' With that size zeroed, the reader finds no CLI header and leaves these lists empty
        ' rather than Nothing.
        Assert.Empty(reader.TypeDefs)
        Assert.Empty(reader.Methods)
        Assert.Empty(reader.TypeNames)
    End Sub

    <Fact>
    Public Sub AMetadataRootWithoutItsSignatureHasNoStreams()
        Dim reader = OwnImage.Read()

        ' Given 0, ReadStreams finds no metadata signature and returns no streams.
        Assert.Empty(reader.ReadStreams(0))
    End Sub

    <Fact>
    Public Sub WithNoBytesTheDictionariesAreOnlyCleared()
        Dim reader As New AssemblyReader()
        reader.TypeNames.Add(1, "left over")

        ' With no Image, ParseImage only clears the dictionaries, and TypeDefs stays Nothing, the
        ' case BuildRows returns early on.
        reader.ParseImage()

        Assert.Empty(reader.TypeNames)
        Assert.Null(reader.TypeDefs)
    End Sub

    <Theory>
    <InlineData("lib.DLL", True)>
    <InlineData("app.exe", False)>
    Public Sub ADllIsToldByItsExtension(ByVal fileName As String, ByVal isDll As Boolean)
        Dim reader As New AssemblyReader()
        reader.FileName = fileName
        reader.Image = IO.File.ReadAllBytes(GetType(AssemblyReader).Assembly.Location)

        ' The image is the program itself, yet IsDll follows the FileName extension alone, and
        ' "lib.DLL" counts despite its capitals.
        reader.ParseImage()

        Assert.Equal(isDll, reader.IsDll)
    End Sub

    <Fact>
    Public Sub FlagDecodersKeepTheLowThreeBitsAndReadTheRest()
        Dim method As New AssemblyReader.MethodFlags(&H86)
        Assert.True(method.IsPinvokeImpl)
        Assert.True(method.IsSynchronized)

        Dim type As New AssemblyReader.TypeFlags(&H100081UI)
        Assert.True(type.IsPrivate)
        Assert.True(type.IsSpecialName)
        Assert.True(type.IsUnknown)

        ' &H9416 is &H8000 + &H1000 + &H400 + &H10 + 6. The low 6 gives IsPublic and each other
        ' part gives one asserted flag, while &H2000, for IsPinvokeImpl, is absent.
        Dim field As New AssemblyReader.FieldFlags(&H9416)
        Assert.True(field.IsPublic)
        Assert.True(field.IsStatic)
        Assert.True(field.HasDefault)
        Assert.True(field.IsRTSpecialName)
        Assert.True(field.HasFieldMarshal)
        Assert.False(field.IsPinvokeImpl)
    End Sub
End Class
